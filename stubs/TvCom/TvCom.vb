''' <summary>
''' Stand-in for the tv.com web site, which is gone. TVMan reaches it as its HTTP proxy
''' (http_proxy=http://127.0.0.1:PORT), so the program's own tv.com addresses stay as they are. It
''' answers the show search and each season's episode list from shows.xml beside it, in pages that
''' settings.xml's showRegex and episodeRegex read, and 404 to anything else.
''' Start: mono TvCom.exe PORT
''' </summary>
Module TvCom

    Private shows As New XmlDocument

    Public Sub Main(ByVal args As String())
        shows.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "shows.xml"))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Answer(client.GetStream())
            End Using
        Loop
    End Sub

    ''' <summary>
    ''' Reads one request. Through a proxy its target is a whole URL; a plain request names only
    ''' the path, which is read against tv.com.
    ''' </summary>
    Private Sub Answer(ByVal stream As NetworkStream)
        Dim reader As New StreamReader(stream)
        Dim requestLine As String = reader.ReadLine()
        Do While reader.ReadLine() <> ""
        Loop

        Dim target As New Uri(New Uri("http://www.tv.com/"), requestLine.Split(" "c)(1))
        Dim page As String = Nothing
        Dim listing As Match = Regex.Match(target.AbsolutePath, "^/show/(\d+)/episode_listings\.html$")
        If target.AbsolutePath = "/search.php" Then
            page = SearchPage(QueryValue(target, "qs"))
        ElseIf listing.Success Then
            page = EpisodePage(listing.Groups(1).Value, QueryValue(target, "season"))
        End If

        Dim status As String = "200 OK"
        If page Is Nothing Then
            status = "404 Not Found"
            page = "<html><body>Not found</body></html>"
        End If
        Dim body As Byte() = Encoding.UTF8.GetBytes(page)
        Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf & _
            "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
        stream.Write(body, 0, body.Length)
    End Sub

    Private Function QueryValue(ByVal target As Uri, ByVal name As String) As String
        Dim pair As String
        For Each pair In target.Query.TrimStart("?"c).Split("&"c)
            If pair.StartsWith(name & "=") Then
                Return Uri.UnescapeDataString(pair.Substring(name.Length + 1).Replace("+", " "))
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' One link to the show's summary page per show whose name holds the search text, in any case.
    ''' </summary>
    Private Function SearchPage(ByVal text As String) As String
        Dim page As New StringBuilder("<html><body><h1>Search results</h1>" & vbLf)
        Dim show As XmlElement
        For Each show In shows.SelectNodes("/shows/show")
            If show.GetAttribute("name").IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0 Then
                page.Append("<a class=""show"" href=""http://www.tv.com/show/" & show.GetAttribute("id") & "/summary.html"">" & show.GetAttribute("name") & "</a>" & vbLf)
            End If
        Next
        Return page.Append("</body></html>").ToString
    End Function

    ''' <summary>
    ''' One link per episode of the season, in order. Nothing when the show or season is unknown.
    ''' </summary>
    Private Function EpisodePage(ByVal id As String, ByVal season As String) As String
        Dim seasonNode As XmlElement
        For Each seasonNode In shows.SelectNodes("/shows/show[@id='" & id & "']/season")
            If seasonNode.GetAttribute("number") = season Then
                Dim page As New StringBuilder("<html><body><h1>Season " & season & "</h1>" & vbLf)
                Dim number As Integer = 1
                Dim episode As XmlNode
                For Each episode In seasonNode.SelectNodes("episode")
                    page.Append("<a class=""episode"" href=""http://www.tv.com/show/" & id & "/episode.html?season=" & season & "&amp;episode=" & number & """>" & episode.InnerText & "</a>" & vbLf)
                    number += 1
                Next
                Return page.Append("</body></html>").ToString
            End If
        Next
        Return Nothing
    End Function

End Module
