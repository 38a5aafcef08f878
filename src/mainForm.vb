' Scans folders of TV episode files, looks up each show and its episode list on a web site, lets
' the user match files to episodes, can rename the files, and saves the result as an XML
' catalogue. On load, the form reads settings.xml and the previous catalogue, and Start! runs
' StartImport on a background thread. StartImport saves the current settings and treats each
' subfolder of a listed path as a show, picking its match from the search page. It then calls
' recurseFolders, which walks the folders and calls ListEpisodes for each season before showing
' the Episode List dialog. These steps pass showName, showURL, season, episodeURL and
' EpisodeTitles through fields, so each must be set before the next call reads it. Every window
' change from the import thread goes through Invoke.
Imports System.IO
Imports System.Xml
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Reflection

Public Class mainForm

    Private tvXML As XmlDocument
    Private settingsXML As XmlDocument
    Private oldTvXML As XmlDocument
    ''' <summary>
    ''' This unstarted thread is never started: Start! replaces it with a new STA thread whenever
    ''' the current one is not alive.
    ''' </summary>
    Private importThread As New Thread(AddressOf StartImport)
    Private appDir As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
    Private selectShowFrm As SelectShow
    Private episodeListFrm As New EpisodeList
    Private showName As String
    Private showURL As String
    Private season As String
    Private episodeURL As String
    Private rootDir As String
    Public seasonRootDir As String
    Private totalFiles As Integer
    Private missingFiles As Integer
    ''' <summary>
    ''' EpisodeTitles and EpisodeURLS are parallel, one entry per parsed episode in page order, and
    ''' are rebuilt by each ListEpisodes call.
    ''' </summary>
    Private EpisodeTitles As ArrayList
    Private EpisodeURLS As ArrayList

    Private Sub btnBrowseSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseSource.Click
        If sourceBrowse.ShowDialog = DialogResult.OK Then
            Dim pathText As String = sourceBrowse.SelectedPath
            Dim lvItem As ListViewItem
            If pathText <> "" Then
                For Each lvItem In lstPaths.Items
                    ' A folder already in the list is not added a second time.
                    If lvItem.SubItems.Item(0).Text = pathText Then
                        Exit Sub
                    End If
                Next

                lstPaths.Items.Add(pathText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the import thread for one season folder and fills the Episode List dialog through
    ''' Invoke, which waits until the window's thread has run each call.
    ''' </summary>
    Public Sub ListEpisodes(ByVal root As String)
        EpisodeURLS = New ArrayList()
        EpisodeTitles = New ArrayList()
        Dim files As String() = Directory.GetFiles(root)
        Invoke(New MethodInvoker(Sub() episodeListFrm.ClearList()))
        Invoke(New MethodInvoker(Sub() episodeListFrm.Text = "Episode List: " & showName & ", Season " & season))

        ' episodeURL is "none" when no show was matched, and then only the local files are listed.
        If episodeURL <> "none" Then
            SetStatus("Downloading list of episodes for '" & showName & ", Season " & season & "'")
            Dim WebSite As String = getWebSite(episodeURL)
            ' A failed download (Nothing or empty) leaves the dialog with no rows, and the
            ' season's missing count is not raised.
            If WebSite = Nothing Then
                Exit Sub
            End If

            Dim epRegEx As String

            Try
                epRegEx = settingsXML.SelectSingleNode("//episodeRegex").InnerText
            Catch ex As Exception
            End Try

            Dim epRegExOptions As RegexOptions
            Try
                ' Each option is set only when its attribute reads 1, and a missing attribute ends
                ' the listing with a message.
                If settingsXML.SelectSingleNode("//episodeRegex").Attributes("singleline").Value = 1 Then
                    epRegExOptions = epRegExOptions Or RegexOptions.Singleline
                End If

                If settingsXML.SelectSingleNode("//episodeRegex").Attributes("ignorecase").Value = 1 Then
                    epRegExOptions = epRegExOptions Or RegexOptions.IgnoreCase
                End If
            Catch ex As Exception
                Invoke(New MethodInvoker(Sub() MsgBox("The episodeRegex element in the settings.xml file is missing some attributes.")))
                Exit Sub
            End Try

            Dim EpisodeMatches As MatchCollection = Regex.Matches(WebSite, epRegEx, epRegExOptions)
            Dim Match As Match
            Dim MatchCounter As Integer = 1
            ' Matches are numbered from 1 in page order. For example, with season "2", the third
            ' match titled "Pilot" is listed as "S2 E3 - Pilot".
            For Each Match In EpisodeMatches
                EpisodeURLS.Add(Match.Groups("url").Value)
                EpisodeTitles.Add(Match.Groups("episodeTitle").Value)
                ' Because Invoke is synchronous, the lambda reads Match and MatchCounter before
                ' the loop moves on.
                Invoke(New MethodInvoker(Sub() episodeListFrm.AddEpisode("S" & season & " E" & MatchCounter & " - " & Match.Groups("episodeTitle").Value)))
                MatchCounter += 1
            Next

            ' Every file in the folder counts here, whatever its extension. For example, 10
            ' episodes and 8 files add 2 to missingFiles, and more files than episodes add
            ' nothing.
            If EpisodeMatches.Count > files.Length Then
                missingFiles += EpisodeMatches.Count - files.Length
            End If
        End If

        Dim file As String
        Dim extension As String
        For Each file In files
            Try
                Dim file_info As FileInfo = New FileInfo(file)
                Dim extArray As String() = txtExtensions.Text.Split(",")

                For Each extension In extArray
                    ' Extensions are compared without dots and case, so " .AVI" in the settings
                    ' matches "show.avi".
                    If file_info.Extension.Replace(".", "").ToLower = extension.Trim.Replace(".", "").ToLower Then
                        If episodeURL <> "" Then
                            rootDir = file.Substring(0, file.LastIndexOf(Path.DirectorySeparatorChar))

                            Dim filenameRegEx As String
                            Try
                                filenameRegEx = settingsXML.SelectSingleNode("//filenameRegex").InnerText
                            Catch ex As Exception
                                Invoke(New MethodInvoker(Sub() MsgBox("The filenameRegex element in the settings.xml file does not exist.")))
                                Exit Sub
                            End Try

                            Dim filenameRegExOptions As RegexOptions = Nothing
                            Try
                                If settingsXML.SelectSingleNode("//filenameRegex").Attributes("singleline").Value = 1 Then
                                    filenameRegExOptions = filenameRegExOptions Or RegexOptions.Singleline
                                End If

                                If settingsXML.SelectSingleNode("//filenameRegex").Attributes("ignorecase").Value = 1 Then
                                    filenameRegExOptions = filenameRegExOptions Or RegexOptions.IgnoreCase
                                End If
                            Catch ex As Exception
                                Invoke(New MethodInvoker(Sub() MsgBox("The filenameRegex element in the settings.xml file is missing some attributes.")))
                                Exit Sub
                            End Try

                            ' The filename regex is matched against the bare file name, not the
                            ' whole path.
                            Dim filenameMatches As MatchCollection = Regex.Matches(file.Substring(file.LastIndexOf(Path.DirectorySeparatorChar) + 1), filenameRegEx, filenameRegExOptions)

                            If filenameMatches.Count > 0 Then
                                Dim Index As Integer = 1
                                ' The "episode" group is 1-based. If it captures "05", the file
                                ' goes to row 4, and without a positive number it goes to row 0.
                                If filenameMatches(0).Groups("episode").Value > 0 Then
                                    Index = filenameMatches(0).Groups("episode").Value
                                End If

                                Invoke(New MethodInvoker(Sub() episodeListFrm.InsertFilenameAt(Index - 1, file.Substring(file.LastIndexOf(Path.DirectorySeparatorChar) + 1))))
                            Else
                                ' A file name the regex does not match is appended after the
                                ' existing rows.
                                Invoke(New MethodInvoker(Sub() episodeListFrm.AddFilename(file.Substring(file.LastIndexOf(Path.DirectorySeparatorChar) + 1))))
                            End If
                        End If

                        ' After the first matching extension, the others are skipped, so a file is
                        ' added only once even when an extension is listed twice.
                        Exit For
                    End If
                Next
            Catch ex As Exception
                SetStatus("Error Occurred! - Please read log.txt for more details.")
                WriteToLog(ex.ToString)
            End Try
        Next
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If saveXMLFile.ShowDialog = DialogResult.OK Then
            Dim filePath As String = saveXMLFile.FileName

            If filePath <> "" Then
                txtXMLPath.Text = filePath
            End If
        End If
    End Sub

    ''' <summary>
    ''' This is the body of the import thread, and it calls EnableForm on every path that ends
    ''' early.
    ''' </summary>
    Private Sub StartImport()
        If lstPaths.Items.Count < 1 Then
            Invoke(New MethodInvoker(Sub() MsgBox("Please add a path to your TV Episodes first.")))
            EnableForm()
            Exit Sub
        End If

        ' The current window settings are saved first, and a failure here only warns before the
        ' scan goes on.
        Try
            If chkRename.Checked = True Then
                settingsXML.SelectSingleNode("//rename").Attributes("use").Value = "1"
            Else
                settingsXML.SelectSingleNode("//rename").Attributes("use").Value = "0"
            End If

            If chkCapitalise.Checked = True Then
                settingsXML.SelectSingleNode("//rename").Attributes("capitalise").Value = "1"
            Else
                settingsXML.SelectSingleNode("//rename").Attributes("capitalise").Value = "0"
            End If

            Dim newRename As XmlCDataSection = settingsXML.CreateCDataSection(txtRename.Text)
            ' The old text is cleared and the rename template is stored as a CDATA section, so its
            ' angle-bracket markers stay literal text.
            settingsXML.SelectSingleNode("//rename").InnerText = ""
            settingsXML.SelectSingleNode("//rename").AppendChild(newRename)

            If lstPaths.Items.Count > 0 Then
                settingsXML.SelectSingleNode("//paths").RemoveAll()

                Dim lvItem As ListViewItem
                Dim newPath As XmlNode
                For Each lvItem In lstPaths.Items
                    newPath = settingsXML.CreateElement("path")
                    newPath.InnerText = lvItem.Text
                    settingsXML.SelectSingleNode("//paths").AppendChild(newPath)
                Next
            End If

            settingsXML.SelectSingleNode("//fileextensions").InnerText = txtExtensions.Text
            settingsXML.SelectSingleNode("//saveto").InnerText = txtXMLPath.Text

            settingsXML.Save(appDir & "\settings.xml")
        Catch ex As Exception
            Invoke(New MethodInvoker(Sub() MsgBox(ex.ToString)))
            WriteToLog("WARNING: Settings could not be saved to settings.xml file.")
        End Try

        ' The catalogue is built fresh each run: a database root with sortorder, template and
        ' paths, followed by one item per show folder.
        tvXML = New XmlDocument
        tvXML.AppendChild(tvXML.CreateElement("database"))

        Dim sortorder As XmlNode = tvXML.CreateElement("sortorder")
        sortorder.InnerText = "display"
        tvXML.SelectSingleNode("//database").AppendChild(sortorder)

        Dim template As XmlNode = tvXML.CreateElement("template")
        template.InnerText = "tv"
        tvXML.SelectSingleNode("//database").AppendChild(template)

        Dim paths As XmlNode = tvXML.CreateElement("paths")
        Dim path As XmlNode
        Dim lvpath As ListViewItem
        For Each lvpath In lstPaths.Items
            path = tvXML.CreateElement("path")
            path.InnerText = lvpath.SubItems.Item(0).Text
            paths.AppendChild(path)
        Next
        tvXML.SelectSingleNode("//database").AppendChild(paths)

        Try
            Dim lvItem As ListViewItem
            For Each lvItem In lstPaths.Items
                ' Listed paths that no longer exist are skipped without a message.
                If Directory.Exists(lvItem.SubItems.Item(0).Text) Then
                    Dim showFolder As String
                    For Each showFolder In Directory.GetDirectories(lvItem.SubItems.Item(0).Text)
                        ' episodeURL is cleared for each show and is set again by recurseFolders
                        ' for every season it finds.
                        episodeURL = ""
                        SetStatus("Searching for show: " & showFolder.Substring(showFolder.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1))

                        ' The search uses the show folder's name, with spaces sent as %20.
                        Dim WebSite As String = getWebSite("http://www.tv.com/search.php?type=11&stype=program&qs=" & showFolder.Substring(showFolder.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1).Replace(" ", "%20") & "&tag=filter;tv_shows")
                        ' A failed search ends the whole import, and no catalogue is saved.
                        If WebSite = Nothing Then
                            EnableForm()
                            Exit Sub
                        End If

                        Dim showRegEx As String
                        Try
                            showRegEx = settingsXML.SelectSingleNode("//showRegex").InnerText
                        Catch ex As Exception
                            Invoke(New MethodInvoker(Sub() MsgBox("The showRegex element in the settings.xml file does not exist.")))
                            EnableForm()
                            Exit Sub
                        End Try

                        Dim showRegExOptions As RegexOptions = Nothing
                        Try
                            If settingsXML.SelectSingleNode("//showRegex").Attributes("singleline").Value = 1 Then
                                showRegExOptions = showRegExOptions Or RegexOptions.Singleline
                            End If

                            If settingsXML.SelectSingleNode("//showRegex").Attributes("ignorecase").Value = 1 Then
                                showRegExOptions = showRegExOptions Or RegexOptions.IgnoreCase
                            End If
                        Catch ex As Exception
                            ' Missing attributes only warn here, and the search goes on with the
                            ' options already set.
                            Invoke(New MethodInvoker(Sub() MsgBox("The showRegex element in the settings.xml file is missing some attributes.")))
                        End Try

                        Dim shownameMatches As MatchCollection = Regex.Matches(WebSite, showRegEx, showRegExOptions)

                        ' With several matches the user picks one. SelectedItem is used as an
                        ' index into the matches, which were added to the dialog in the same
                        ' order.
                        If shownameMatches.Count > 1 Then
                            selectShowFrm = New SelectShow
                            selectShowFrm.FolderName = showFolder.Substring(showFolder.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)

                            Dim Match As Match
                            For Each Match In shownameMatches
                                selectShowFrm.AddShow(Match.Groups("show").Value)
                            Next

                            ' Shown on the window's thread while this one waits: under Mono two threads
                            ' pumping windows at once crash now and then.
                            Invoke(New MethodInvoker(Sub() selectShowFrm.ShowDialog(Me)))

                            showURL = shownameMatches(selectShowFrm.SelectedItem).Groups("url").Value
                            showName = shownameMatches(selectShowFrm.SelectedItem).Groups("show").Value
                        ElseIf shownameMatches.Count = 1 Then
                            showURL = shownameMatches(0).Groups("url").Value
                            showName = shownameMatches(0).Groups("show").Value
                        Else
                            ' With no match, the folder name becomes the show name, and the empty
                            ' URL later makes episodeURL "none".
                            showURL = ""
                            showName = showFolder.Substring(showFolder.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
                        End If

                        tvXML.SelectSingleNode("//database").AppendChild(recurseFolders(showFolder))
                    Next
                End If
            Next

            ' Unless a full re-scan is on, any item whose parameter path no longer exists as a
            ' file or folder is removed from its parent. This includes items copied from the old
            ' catalogue.
            If chkRescan.Checked = False Then
                Dim parameterNode As XmlNode
                Dim parameterCount As Integer = tvXML.SelectNodes("//parameter").Count
                Dim parameterProgress As Integer = 0

                For Each parameterNode In tvXML.SelectNodes("//parameter")
                    ' For example, with 4 parameters the third pass shows 100 / 4 * 2 = 50%.
                    SetStatus("Scanning for missing files..." & Math.Round(100 / parameterCount * parameterProgress) & "%")

                    If parameterNode.InnerText <> "" Then
                        If (Not File.Exists(parameterNode.InnerText) And Not Directory.Exists(parameterNode.InnerText)) Then
                            parameterNode.ParentNode.ParentNode.RemoveChild(parameterNode.ParentNode)
                        End If
                    End If

                    parameterProgress += 1
                Next
            End If

            SetStatus("Import complete!")
            ' The XML declaration is put before the database element just before saving, to the
            ' path in txtXMLPath.
            Dim xmlDeclaration As XmlDeclaration = tvXML.CreateXmlDeclaration("1.0", "utf-8", String.Empty)
            Dim root As XmlElement = tvXML.DocumentElement
            tvXML.InsertBefore(xmlDeclaration, root)
            tvXML.Save(txtXMLPath.Text)
            SetStatus("Import complete! XML Saved.")

            EnableForm()

            tvXML = Nothing
        Catch ex1 As ThreadAbortException
            Exit Sub
        Catch ex As Exception
            WriteToLog(ex.ToString)
            SetStatus("Error Occurred! - Please read log.txt for more details.")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the catalogue item of a folder, holding one item per subfolder and then one per
    ''' episode file. A folder that directly holds a file with a listed extension is a season: its
    ''' files are matched to the episodes in the Episode List dialog, and renamed when Rename is on.
    ''' </summary>
    Private Function recurseFolders(ByVal folder As String) As XmlNode
        ' Every item has a display and a parameter child, and the parameter holds the folder or
        ' file path.
        Dim item As XmlNode = tvXML.CreateElement("item")
        ' The show folder shows the show name. The call for a subfolder sets its own name below.
        item.AppendChild(tvXML.CreateElement("display")).InnerText = showName
        item.AppendChild(tvXML.CreateElement("parameter")).InnerText = folder

        ' A folder counts as a season if any file directly inside it has a listed extension. Files
        ' in its subfolders do not count.
        Dim isSeason As Boolean = False
        Dim folderFile As String
        Dim extension As String
        For Each folderFile In Directory.GetFiles(folder)
            For Each extension In txtExtensions.Text.Split(",")
                If Path.GetExtension(folderFile).Replace(".", "").ToLower = extension.Trim.Replace(".", "").ToLower Then
                    isSeason = True
                End If
            Next
        Next

        ' Unless a full re-scan is asked for, a season already in the old catalogue is kept as it is.
        If isSeason And chkRescan.Checked = False Then
            ' Old items are found by their exact parameter path, and ImportNode copies the old
            ' season with all its episode items into the new catalogue, with no dialog and no
            ' renaming.
            Dim oldItem As XmlNode = oldTvXML.SelectSingleNode("//item[parameter=""" & folder & """]")
            If Not oldItem Is Nothing Then
                Return tvXML.ImportNode(oldItem, True)
            End If
        End If

        Dim subFolder As String
        For Each subFolder In Directory.GetDirectories(folder)
            ' Subfolder items come before any episode items, and each one's display is set to its
            ' folder name after the recursive call returns.
            Dim subItem As XmlNode = item.AppendChild(recurseFolders(subFolder))
            subItem.SelectSingleNode("display").InnerText = Path.GetFileName(subFolder)
        Next

        ' A folder that is not a season returns with only its subfolders.
        If isSeason = False Then
            Return item
        End If

        ' "Season 02" is season 2. A folder with no number in its name is season 1.
        Dim seasonNumber As Match = Regex.Match(Path.GetFileName(folder), "\d+")
        season = "1"
        If seasonNumber.Success Then
            season = CInt(seasonNumber.Value).ToString
        End If

        ' These fields are set for ListEpisodes and the Episode List dialog, and must be set
        ' before both calls below.
        seasonRootDir = folder
        If showURL = "" Then
            episodeURL = "none"
        Else
            ' For example, ".../summary.html" with season "3" becomes
            ' ".../episode_listings.html?season=3". A URL without "summary.html" is used
            ' unchanged.
            episodeURL = showURL.Replace("summary.html", "episode_listings.html?season=" & season)
        End If
        ' The counts are reset for each season. ImportCount counts matching files in this folder
        ' and its subfolders, and ListEpisodes adds the missing episodes.
        totalFiles = 0
        missingFiles = 0
        ImportCount(New DirectoryInfo(folder))
        ListEpisodes(folder)
        SetStatus(showName & ", Season " & season & ": " & totalFiles & " files, " & missingFiles & " episodes missing")

        ' Closing the dialog by its title bar counts as Skip. Like Select Show, it is shown on the
        ' window's thread while this one waits.
        episodeListFrm.myCaller = Me
        episodeListFrm.CloseState = False
        Invoke(New MethodInvoker(Sub() episodeListFrm.ShowDialog(Me)))

        ' On Skip the season keeps only its subfolder items, and none of its files are added.
        If episodeListFrm.CloseState = False Then
            Return item
        End If

        ' Episode rows are numbered in order, and the k-th one takes the k-th title. A spanned file
        ' is renamed from its first row only, and its later rows use the new name.
        Dim newPaths As New Hashtable
        ' episodeNumber counts the episode rows seen so far. It is the 0-based title index before
        ' the increment and the 1-based episode number after it. For example, rows episode,
        ' episode, file-only, episode are numbered 1, 2, none, 3.
        Dim episodeNumber As Integer = 0
        Dim i As Integer
        For i = 0 To episodeListFrm.TotalEpisodes - 1
            Dim title As String = ""
            Dim hasEpisode As Boolean = episodeListFrm.Episode(i) <> ""
            If hasEpisode Then
                title = removeHTML(EpisodeTitles(episodeNumber))
                episodeNumber += 1
            End If

            Dim fileName As String = episodeListFrm.Filename(i)
            If fileName <> "" Then
                Dim filePath As String = Path.Combine(folder, fileName)
                ' A spanned row whose file was already handled reuses the stored path, so the same
                ' file is not moved twice.
                If episodeListFrm.Spanned(i) And newPaths.ContainsKey(fileName) Then
                    filePath = newPaths(fileName)
                ElseIf chkRename.Checked And hasEpisode Then
                    ' For example, the template "<seasonxx>x<epnumxx> - <eptitle>" with season
                    ' "2", episode 5 and title "Pilot" gives "02x05 - Pilot", and the file's own
                    ' extension is added after.
                    Dim newName As String = txtRename.Text.Replace("<seasonxx>", season.PadLeft(2, "0"c)).Replace("<seasonx>", season)
                    newName = newName.Replace("<epnumxx>", episodeNumber.ToString("00")).Replace("<epnumx>", episodeNumber.ToString)
                    ' GetLegalFileName runs after the title and show name are inserted, so
                    ' characters such as "/" in a title become "-".
                    newName = GetLegalFileName(newName.Replace("<eptitle>", title).Replace("<show>", showName))
                    If chkCapitalise.Checked Then
                        ' Proper case is applied before the extension is added, so the extension
                        ' keeps its own case.
                        newName = StrConv(newName, VbStrConv.ProperCase)
                    End If
                    newName = Path.Combine(folder, newName & Path.GetExtension(fileName))
                    If newName <> filePath Then
                        ' If the move fails, for example because the new name already exists, the
                        ' exception leaves this function and ends the import in StartImport's
                        ' handler.
                        File.Move(filePath, newName)
                    End If
                    filePath = newName
                End If
                ' Each original file name maps to its current path, so later spanned rows use the
                ' new name.
                newPaths(fileName) = filePath

                ' A file-only row shows its file name, and an episode row the text ListEpisodes lists.
                Dim display As String = fileName
                If hasEpisode Then
                    display = "S" & season & " E" & episodeNumber & " - " & title
                End If
                Dim episodeItem As XmlNode = item.AppendChild(tvXML.CreateElement("item"))
                episodeItem.AppendChild(tvXML.CreateElement("display")).InnerText = display
                episodeItem.AppendChild(tvXML.CreateElement("parameter")).InnerText = filePath
                If chkEpisodeCoverart.Checked Then
                    episodeItem.AppendChild(tvXML.CreateElement("image")).InnerText = Path.Combine(appDir, "images", "episode.png")
                End If
            End If
        Next

        Return item
    End Function

    ''' <summary>
    ''' Returns Nothing on any failure, and callers test for Nothing. A WebException is shown to the
    ''' user, while other errors are only logged. Under Mono, Cancel! during a download also ends in
    ''' a WebException, which is not shown, so that the abort goes on.
    ''' </summary>
    Private Function getWebSite(ByVal URL As String) As String
        ' The whole response body is read as one string for the regex matching in the callers.
        Try
            Dim request As HttpWebRequest = WebRequest.Create(URL)
            Dim response As HttpWebResponse = request.GetResponse
            Dim reader As StreamReader = New StreamReader(response.GetResponseStream)
            getWebSite = reader.ReadToEnd
            response.Close()
        Catch ex As WebException When (Thread.CurrentThread.ThreadState And ThreadState.AbortRequested) = 0
            Invoke(New MethodInvoker(Sub() MsgBox("TVMan was unable to download information from the internet." & vbCr & "Please ensure you are connected to the internet and TVMan.exe is not being blocked by a firewall.")))
            SetStatus("Unable to connect to the internet...")
            Return Nothing
        Catch ex As Exception
            WriteToLog(ex.ToString)
            ' Leaving here without setting the result returns Nothing, as the WebException case
            ' does.
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Adds to totalFiles once for each extension, using a "*.ext" pattern, and recurses into every
    ''' subfolder. For example, "avi, mpg" searches "*.avi" and then "*.mpg".
    ''' </summary>
    Private Sub ImportCount(ByVal dir_info As DirectoryInfo)
        Dim ext As String
        Dim Dir As DirectoryInfo
        For Each ext In txtExtensions.Text.Split(",")
            totalFiles = totalFiles + dir_info.GetFiles("*." & ext.Trim.Replace(".", "")).Length
        Next
        For Each Dir In dir_info.GetDirectories()
            ImportCount(Dir)
        Next Dir
    End Sub

    ''' <summary>
    ''' Closing the window stops a running import, and any error from Abort is ignored.
    ''' </summary>
    Private Sub mainForm_Close(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            importThread.Abort()
        Catch ex As Exception
            'do nothing
        End Try
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        ' Only the first selected path is removed.
        If lstPaths.SelectedItems.Count > 0 Then
            If lstPaths.SelectedItems.Item(0).SubItems.Item(0).Text <> "" Then
                lstPaths.Items.RemoveAt(lstPaths.SelectedIndices.Item(0))
            End If
        End If
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        ' While an import runs, btnBrowseSource is disabled, so the same button acts as Cancel!.
        If btnBrowseSource.Enabled = False Then
            importThread.Abort()

            EnableForm()
            statusBar.Text = "Cancelled!"
        Else
            If txtXMLPath.Text <> "" Then
                ' STA is set before Start, as Windows Forms expects of a thread that works with
                ' its controls. The import's messages and dialogs are shown on the window's thread.
                If importThread Is Nothing Then
                    importThread = New Thread(AddressOf StartImport)
                    importThread.ApartmentState = ApartmentState.STA
                    importThread.Start()
                ElseIf importThread.IsAlive = False Then
                    Try
                        importThread = New Thread(AddressOf StartImport)
                        importThread.ApartmentState = ApartmentState.STA
                        importThread.Start()
                    Catch ex As Exception

                    End Try
                End If

                DisableForm()
                btnStart.Text = "Cancel!"
            Else
                MsgBox("Please enter the path to the TV database XML file.")
            End If
        End If
    End Sub

    Private Sub mainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Passing False starts a fresh log.txt on each launch.
        WriteToLog("Started TVMan...", False)

        settingsXML = New XmlDocument
        ' No resolver is set, so the settings file's external references and DTDs are not fetched.
        settingsXML.XmlResolver = Nothing
        If File.Exists(appDir & "\settings.xml") Then
            Try
                settingsXML.Load(appDir & "\settings.xml")
            Catch ex As Exception
                MsgBox("The settings.xml file is invalid. Please check the format of the settings.xml file for any XML mistakes.")
            End Try
        Else
            MsgBox("The settings.xml file does not exist. Please make sure the settings.xml file is in the same folder as TVMan.exe")
        End If

        ' Each settings section is read in its own Try, so a fault in one section keeps the
        ' defaults for that section only.
        Try
            Dim pathNodes As XmlNodeList = settingsXML.SelectNodes("//path")
            Dim pathNode As XmlNode
            For Each pathNode In pathNodes
                lstPaths.Items.Add(pathNode.InnerText)
            Next
        Catch ex As Exception
            WriteToLog("WARNING: Path settings could not be loaded from the setting.xml file. Please check the XML format.")
        End Try

        Try
            txtExtensions.Text = settingsXML.SelectSingleNode("//fileextensions").InnerText
        Catch ex As Exception
            txtExtensions.Text = "avi, mpg, mpeg"
            WriteToLog("WARNING: Filename extensions settings could not be loaded from the setting.xml file. Please check the XML format.")
        End Try

        Try
            txtXMLPath.Text = settingsXML.SelectSingleNode("//saveto").InnerText

            oldTvXML = New XmlDocument
            oldTvXML.XmlResolver = Nothing
            ' When no catalogue exists at the save path, a full re-scan is forced, since there are
            ' no old seasons to keep.
            If File.Exists(txtXMLPath.Text) Then
                oldTvXML.Load(txtXMLPath.Text)
            Else
                chkRescan.Checked = True
            End If
        Catch ex As Exception
            txtXMLPath.Text = "c:\tv.xml"
            WriteToLog("WARNING: XML save path settings could not be loaded from the setting.xml file. Please check the XML format.")
        End Try

        Try
            ' StartImport writes "1" or "0" into these attributes, and CBool reads them back as
            ' True or False.
            chkRename.Checked = CBool(settingsXML.SelectSingleNode("//rename").Attributes("use").Value)
            txtRename.Text = settingsXML.SelectSingleNode("//rename").InnerText
            chkCapitalise.Checked = CBool(settingsXML.SelectSingleNode("//rename").Attributes("capitalise").Value)
        Catch ex As Exception
            chkRename.Checked = False
            txtRename.Text = "<seasonxx>x<epnumxx> - <eptitle>"
            WriteToLog("WARNING: Rename settings could not be loaded from the setting.xml file. Please check the XML format.")
        End Try

        Try
            Dim episodeArtUse As Boolean = CBool(settingsXML.SelectSingleNode("//episodeArt").Attributes("use").Value)

            chkEpisodeCoverart.Checked = episodeArtUse
        Catch ex As Exception
            chkEpisodeCoverart.Checked = False
            WriteToLog("WARNING: Episode coverart settings could not be loaded from the setting.xml file. Please check the XML format.")
        End Try

        ' This menu's items insert the rename markers at the caret.
        txtRename.ContextMenu = mnuRename
    End Sub

    ''' <summary>
    ''' btnStart is left enabled so it can cancel, and the disabled btnBrowseSource is what
    ''' btnStart_Click reads as "import running".
    ''' </summary>
    Private Sub DisableForm()
        btnBrowseSource.Enabled = False
        btnRemove.Enabled = False
        txtExtensions.Enabled = False
        txtXMLPath.Enabled = False
        btnSave.Enabled = False
        txtRename.Enabled = False
        chkRename.Enabled = False
        chkEpisodeCoverart.Enabled = False
        chkRescan.Enabled = False
        chkCapitalise.Enabled = False
    End Sub

    ''' <summary>
    ''' The import thread changes the window through these (and fills the Episode List and shows its
    ''' messages the same way), on the window's own thread: under Mono, painting a control from two
    ''' threads at once throws or corrupts memory. EnableForm also sets Start! back.
    ''' </summary>
    Private Sub SetStatus(ByVal text As String)
        statusBar.Invoke(New MethodInvoker(Sub() statusBar.Text = text))
    End Sub

    Private Sub EnableForm()
        ' From the import thread, EnableForm calls itself again on the window's thread and
        ' returns.
        If InvokeRequired Then
            Invoke(New MethodInvoker(AddressOf EnableForm))
            Exit Sub
        End If
        btnStart.Text = "Start!"
        btnBrowseSource.Enabled = True
        btnRemove.Enabled = True
        txtExtensions.Enabled = True
        txtXMLPath.Enabled = True
        btnSave.Enabled = True
        txtRename.Enabled = True
        chkRename.Enabled = True
        chkEpisodeCoverart.Enabled = True
        chkRescan.Enabled = True
        chkCapitalise.Enabled = True
    End Sub

    ''' <summary>
    ''' Removes the same index from both lists so they stay parallel with the Episode List rows. An
    ''' index out of range is ignored.
    ''' </summary>
    Public Sub RemoveEpisode(ByVal episodeIndex As Integer)
        Try
            EpisodeTitles.RemoveAt(episodeIndex)
            EpisodeURLS.RemoveAt(episodeIndex)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' "\", "/" and ":" become "-", while "*", "?", "&lt;", "&gt;", "|" and the double quote are
    ''' dropped. For example, "Who? Me: 1/2" becomes "Who Me- 1-2". An empty name returns Nothing,
    ''' since LegalName is never assigned.
    ''' </summary>
    Public Function GetLegalFileName(ByVal FileName As String) As String
        Dim Counter As Integer
        Dim LegalName As String
        For Counter = 0 To FileName.Length - 1 Step 1
            Select Case FileName.Substring(Counter, 1)
                Case "\"
                    LegalName = LegalName & "-"
                Case "/"
                    LegalName = LegalName & "-"
                Case ":"
                    LegalName = LegalName & "-"
                Case "*"

                Case "?"

                Case "<"

                Case ">"

                Case "|"

                Case ControlChars.Quote

                Case Else
                    LegalName = LegalName & FileName.Substring(Counter, 1)
            End Select
        Next

        Return LegalName
    End Function

    Public Function removeHTML(ByVal text As String) As String
        ' The non-greedy pattern removes each tag separately, then &nbsp; becomes a space and runs
        ' of whitespace shrink to one space. For example, "<b>The&nbsp;Pilot</b>" becomes "The
        ' Pilot". The ends are not trimmed.
        text = Regex.Replace(text, "<.*?>", "")
        text = Regex.Replace(text, "&nbsp;", " ")
        text = Regex.Replace(text, "\s+", " ")

        Return text
    End Function

    Public Sub WriteToLog(ByVal msg As String, Optional ByVal Append As Boolean = True)
        ' The file is opened and closed on each call, and each line is stamped with the current
        ' time.
        Dim Log As New StreamWriter((appDir & "\log.txt"), Append)

        Log.WriteLine("[" & Now() & "] " & msg)
        Log.Close()
    End Sub

    Private Sub InsertIntoRename(ByVal text As String)
        ' SelectionStart is the start of the selection, so it is still valid after the selected
        ' text is cleared.
        Dim carPos = txtRename.SelectionStart()

        txtRename.SelectedText = ""
        txtRename.Text = txtRename.Text.Substring(0, txtRename.SelectionStart) + text + txtRename.Text.Substring(txtRename.SelectionStart)

        ' The caret moves to just after the inserted text. For example, a caret at 3 plus "<show>"
        ' ends at 9.
        txtRename.SelectionStart = carPos + text.Length
    End Sub

    ''' <summary>
    ''' Each menu handler inserts one of the markers that recurseFolders replaces when it renames a
    ''' file.
    ''' </summary>
    Private Sub mnuSeasonxx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSeasonxx.Click
        InsertIntoRename("<seasonxx>")
    End Sub

    Private Sub mnuSeasonx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSeasonx.Click
        InsertIntoRename("<seasonx>")
    End Sub

    Private Sub mnuEpxx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEpxx.Click
        InsertIntoRename("<epnumxx>")
    End Sub

    Private Sub mnuEpx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEpx.Click
        InsertIntoRename("<epnumx>")
    End Sub

    Private Sub mnuEpTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEpTitle.Click
        InsertIntoRename("<eptitle>")
    End Sub

    Private Sub mnuShowName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowName.Click
        InsertIntoRename("<show>")
    End Sub
End Class
