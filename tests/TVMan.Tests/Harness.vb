''' <summary>
''' Runs TVMan as its Sub Main starts it, on a thread of its own, with the tv.com stand-in as its
''' HTTP proxy, and answers its windows the way a user does.
''' </summary>
Public Class Harness
    Implements IDisposable

    Public Shared ReadOnly AppDir As String = Path.GetDirectoryName(GetType(Harness).Assembly.Location)
    Private Shared standInProcess As Diagnostics.Process
    Private Shared port As Integer

    Public ReadOnly Form As mainForm
    Public ReadOnly Root As String
    Public ReadOnly CatalogueFile As String
    Private ReadOnly ui As Thread

    ''' <summary>
    ''' Starts the program with a settings.xml made from the one that ships, for the source folder
    ''' root and the catalogue root/tv.xml; with no settings.xml when root is Nothing.
    ''' </summary>
    Public Sub New(ByVal root As String, Optional ByVal rename As Boolean = False, Optional ByVal capitalise As Boolean = False, Optional ByVal art As Boolean = False, Optional ByVal pattern As String = Nothing)
        If standInProcess Is Nothing Then StandIn("START")
        ' The windows of earlier tests are finalized now, not while this one paints (Mono's drawing
        ' library is not safe across threads).
        GC.Collect()
        GC.WaitForPendingFinalizers()
        ' A window used from a thread that does not own it throws, instead of crashing now and then.
        Control.CheckForIllegalCrossThreadCalls = True
        Me.Root = root
        Dim settingsFile As String = Path.Combine(AppDir, "settings.xml")
        File.Delete(settingsFile)
        If root IsNot Nothing Then
            CatalogueFile = Path.Combine(root, "tv.xml")
            Dim doc As New XmlDocument
            doc.Load(Path.Combine(AppDir, "shipped-settings.xml"))
            doc.SelectSingleNode("//paths").AppendChild(doc.CreateElement("path")).InnerText = root
            doc.SelectSingleNode("//saveto").InnerText = CatalogueFile
            doc.SelectSingleNode("//rename/@use").Value = If(rename, "1", "0")
            doc.SelectSingleNode("//rename/@capitalise").Value = If(capitalise, "1", "0")
            doc.SelectSingleNode("//episodeArt/@use").Value = If(art, "1", "0")
            If pattern IsNot Nothing Then doc.SelectSingleNode("//rename").InnerText = pattern
            doc.Save(settingsFile)
        End If
        ui = New Thread(AddressOf main.Main)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        ' Loading ends by giving the rename box its menu; with no settings.xml a message stops it.
        Form = WaitFor(Of mainForm)(Function(f) root Is Nothing OrElse f.txtRename.ContextMenu IsNot Nothing)
    End Sub

    ''' <summary>START runs the stand-in on the port the program was given; other words are
    ''' signals to it, such as KILL (not running) and STOP (not answering).</summary>
    Public Shared Sub StandIn(ByVal signal As String)
        If signal <> "START" Then
            Diagnostics.Process.Start("kill", "-" & signal & " " & standInProcess.Id).WaitForExit()
            Return
        End If
        If port = 0 Then
            Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            probe.Start()
            port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
            probe.Stop()
            Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & port)
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() standInProcess.Kill()
        End If
        standInProcess = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", """" & Path.Combine(AppDir, "TvCom.exe") & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Thread.Sleep(1500)
    End Sub

    ''' <summary>A new folder holding the given files, paths relative to it.</summary>
    Public Shared Function Tree(ByVal ParamArray files As String()) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "tvman-" & Guid.NewGuid.ToString("N"))
        For Each name As String In files
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(folder, name)))
            File.WriteAllText(Path.Combine(folder, name), name)
        Next
        Return folder
    End Function

    ''' <summary>Waits until a window of type T that fits is shown.</summary>
    Public Shared Function WaitFor(Of T As Form)(Optional ByVal fits As Func(Of T, Boolean) = Nothing) As T
        Dim until As Date = Now.AddSeconds(20)
        Do While Now < until
            Try
                For Each open As Form In Application.OpenForms
                    If TypeOf open Is T AndAlso open.Visible AndAlso (fits Is Nothing OrElse fits(CType(open, T))) Then Return CType(open, T)
                Next
            Catch ex As InvalidOperationException
            End Try
            Thread.Sleep(50)
        Loop
        Throw New TimeoutException("No " & GetType(T).Name & " window " & String.Join(",", Application.OpenForms.Cast(Of Form).Select(Function(f) f.Name & ":" & f.Visible & ":" & f.Text & ":" & If(TypeOf f Is mainForm, CType(f, mainForm).statusBar.Text, ""))))
    End Function

    ''' <summary>Does a user's action on the thread that owns the window.</summary>
    Public Shared Sub Act(Of T As Control)(ByVal window As T, ByVal action As Action(Of T))
        window.Invoke(New MethodInvoker(Sub() action(window)))
    End Sub

    ''' <summary>Waits for the next window of type T, acts on it and waits until its modal loop has
    ''' ended (or it shows another title).</summary>
    Public Shared Sub Answer(Of T As Form)(ByVal action As Action(Of T), Optional ByVal fits As Func(Of T, Boolean) = Nothing)
        Dim window As T = WaitFor(fits)
        Dim title As String = window.Text
        Act(window, action)
        Dim until As Date = Now.AddSeconds(10)
        Do While window.Modal And window.Text = title And Now < until
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>Waits for a message box and closes it, returning its text.</summary>
    Public Shared Function Message() As String
        Dim text As String = Nothing
        Answer(Of Form)(Sub(box)
                            text = box.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                            box.Close()
                        End Sub, Function(f) f.GetType.Name = "MessageBoxForm")
        Return text
    End Function

    Public Shared ReadOnly OK As Action(Of EpisodeList) = Sub(list) list.btnOK.PerformClick()

    ''' <summary>Presses Start!, gives each answer in turn and waits until the import has ended.</summary>
    Public Sub Import(ByVal ParamArray answers As Action())
        Form.BeginInvoke(New MethodInvoker(AddressOf Form.btnStart.PerformClick))
        For Each answer As Action In answers
            answer()
        Next
        Dim until As Date = Now.AddSeconds(20)
        Do Until Form.btnBrowseSource.Enabled Or Now > until
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>The catalogue's items in a folder of the source ("" for the shows), in order, as
    ''' display=file name.</summary>
    Public Function Items(ByVal folder As String) As String()
        Dim doc As New XmlDocument
        doc.Load(CatalogueFile)
        Dim found As New List(Of String)
        Dim xpath As String = "/database/item"
        If folder <> "" Then xpath = "//item[parameter=""" & Path.Combine(Root, folder) & """]/item"
        For Each item As XmlNode In doc.SelectNodes(xpath)
            found.Add(item("display").InnerText & "=" & Path.GetFileName(item("parameter").InnerText))
        Next
        Return found.ToArray
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Act(Form, Sub(f) f.Close())
        ui.Join(10000)
    End Sub

End Class
