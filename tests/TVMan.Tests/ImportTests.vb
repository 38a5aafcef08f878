<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The Start! button's job: the catalogue built from the source folders, with the files matched
''' to tv.com's episodes in the Episode List dialog.
''' </summary>
Public Class ImportTests

    ''' <summary>
    ''' Waits for the next Episode List dialog and presses its OK. Each season folder the import
    ''' lists needs one of these.
    ''' </summary>
    Private Shared ReadOnly OK As Action = Sub() Harness.Answer(Harness.OK)

    <Fact>
    Public Sub ImportsRenamesAndCataloguesAShowOfTwoSeasons()
        ' The second season uses a zero-padded folder name and the sNNeNN file form, and still
        ' resolves to season 2, episode 2.
        Using app As New Harness(Harness.Tree("Lost/Season 1/Lost 1x01.avi", "Lost/Season 1/Lost 1x02.avi", "Lost/Season 02/lost.s02e02.avi"), rename:=True)
            app.Import(OK, OK)
            Dim doc As New XmlDocument
            doc.Load(app.CatalogueFile)
            Assert.Equal(app.Root, doc.SelectSingleNode("/database/paths/path").InnerText)
            Assert.Equal({"Lost=Lost"}, app.Items(""))
            ' The seasons are sorted because their order in the catalogue is not part of what is
            ' checked.
            Assert.Equal({"Season 02=Season 02", "Season 1=Season 1"}, app.Items("Lost").OrderBy(Function(s) s))
            Assert.Equal({"S1 E1 - Pilot (1)=01x01 - Pilot (1).avi", "S1 E2 - Pilot (2)=01x02 - Pilot (2).avi"}, app.Items("Lost/Season 1"))
            Assert.Equal({"S2 E2 - Adrift (Part 2)=02x02 - Adrift (Part 2).avi"}, app.Items("Lost/Season 02"))
            Assert.True(File.Exists(Path.Combine(app.Root, "Lost/Season 1/01x02 - Pilot (2).avi")))
            ' Renaming moves the file: the old name is gone and only the new one is left.
            Assert.False(File.Exists(Path.Combine(app.Root, "Lost/Season 1/Lost 1x02.avi")))
        End Using
    End Sub

    <Fact>
    Public Sub RenamesWithCapitalsAndLeavesRenamedFilesAlone()
        Dim root As String = Harness.Tree("Star Trek/Season 1/star trek 1x02.avi")
        ' Both runs use the same tree, so the second run meets the file the first one renamed and
        ' must produce the same name and the same single file.
        For Each run As Integer In {1, 2}
            Using app As New Harness(root, rename:=True, capitalise:=True, pattern:="episode <seasonx>x<epnumxx> of <show> - <eptitle>")
                ' Rescan is turned on so the already catalogued season is listed again and its
                ' file is matched a second time.
                Harness.Act(app.Form, Sub(f) f.chkRescan.Checked = True)
                app.Import(OK)
                ' From the pattern, <seasonx> gives 1 and <epnumxx> gives 02. Capitalising raises
                ' the first letter of each word, which turns 1x02 into 1X02. In the file name the
                ' title's ':' and '/' become '-' and its '?' is dropped, while the display keeps
                ' the title as it is.
                Assert.Equal({"S1 E2 - Where No Man: Part 1/2?=Episode 1X02 Of Star Trek - Where No Man- Part 1-2.avi"}, app.Items("Star Trek/Season 1"))
                Assert.Equal({"Episode 1X02 Of Star Trek - Where No Man- Part 1-2.avi"}, Directory.GetFiles(Path.Combine(root, "Star Trek/Season 1")).Select(AddressOf Path.GetFileName).ToArray)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub SkipCataloguesNoEpisodesAndRenamesNothing()
        Using app As New Harness(Harness.Tree("Lost/Season 1/Lost 1x01.avi"), rename:=True)
            ' Skip closes the dialog without matching, so the season gets no items and the file
            ' keeps its old name even with rename on.
            app.Import(Sub() Harness.Answer(Of EpisodeList)(Sub(list) list.btnSkip.PerformClick()))
            Assert.Empty(app.Items("Lost/Season 1"))
            Assert.True(File.Exists(Path.Combine(app.Root, "Lost/Season 1/Lost 1x01.avi")))
        End Using
    End Sub

    <Fact>
    Public Sub FolderMatchingTwoShowsAsksWhichShow()
        ' The tv.com search is a case-insensitive substring match, so the folder name Star matches
        ' two shows and the show dialog opens before any episode list.
        Using app As New Harness(Harness.Tree("Star/Season 1/Star 1x01.avi"))
            Dim shows As String() = Nothing
            app.Import(Sub() Harness.Answer(Of SelectShow)(
                Sub(dialog)
                    Assert.Contains("'Star'", dialog.lblFolder.Text)
                    shows = dialog.lstShows.Items.Cast(Of String).ToArray
                    ' Index 1 is the second search result. The catalogue then names the show item
                    ' after that result and keeps the folder as its file.
                    dialog.lstShows.SelectedIndex = 1
                    dialog.btnOK.PerformClick()
                End Sub), OK)
            Assert.Equal({"Star Trek", "Star Wars Rebels"}, shows)
            Assert.Equal({"Star Wars Rebels=Star"}, app.Items(""))
            Assert.Equal({"S1 E1 - Spark of Rebellion=Star 1x01.avi"}, app.Items("Star/Season 1"))
        End Using
    End Sub

    <Fact>
    Public Sub FolderMatchingNoShowIsCataloguedByFileName()
        ' No show matches, so the episode list has no titles. The file sits directly in the show
        ' folder, with no season folder between.
        Using app As New Harness(Harness.Tree("Unknown Show/Unknown Show 1x01.avi"), rename:=True)
            app.Import(Sub() Harness.Answer(Of EpisodeList)(
                Sub(list)
                    Assert.Equal("", list.Episode(0))
                    list.btnOK.PerformClick()
                End Sub))
            ' With no episode to name it, the file is catalogued under its own name and is not
            ' renamed, even with rename on.
            Assert.Equal({"Unknown Show 1x01.avi=Unknown Show 1x01.avi"}, app.Items("Unknown Show"))
        End Using
    End Sub

    <Fact>
    Public Sub CoverartGivesEachEpisodeTheShippedImage()
        Using app As New Harness(Harness.Tree("Lost/Season 1/Lost 1x01.avi"), art:=True)
            app.Import(OK)
            Dim doc As New XmlDocument
            doc.Load(app.CatalogueFile)
            Dim image As String = doc.SelectSingleNode("//item[parameter=""" & Path.Combine(app.Root, "Lost/Season 1/Lost 1x01.avi") & """]/image").InnerText
            ' The image path points at the image shipped under the program's images folder, not at
            ' a copy beside the episode.
            Assert.Equal(Path.Combine(Harness.AppDir, "images", "episode.png"), image)
            Assert.True(File.Exists(image))
        End Using
    End Sub

    <Fact>
    Public Sub RescanOffKeepsCataloguedSeasonsAndDropsGoneFiles()
        Dim root As String = Harness.Tree("Lost/Season 1/Lost 1x01.avi", "Lost/Season 1/Lost 1x02.avi", "Lost/Season 2/Lost 2x01.avi", "Lost/Season 2/Lost 2x02.avi")
        Using app As New Harness(root)
            ' The first run catalogues both seasons and writes tv.xml. The second harness then
            ' reloads from that same root.
            app.Import(OK, OK)
        End Using
        File.Delete(Path.Combine(root, "Lost/Season 1/Lost 1x02.avi"))
        File.Delete(Path.Combine(root, "Lost/Season 2/Lost 2x01.avi"))
        Directory.CreateDirectory(Path.Combine(root, "Lost/Season 3"))
        File.WriteAllText(Path.Combine(root, "Lost/Season 3/Lost 3x01.avi"), "")
        Using app As New Harness(root)
            ' Rescan is off by default, so seasons already in the catalogue are kept without being
            ' listed again.
            Assert.False(app.Form.chkRescan.Checked)
            Dim seasons As New List(Of String)
            app.Import(Sub() Harness.Answer(Of EpisodeList)(
                Sub(list)
                    seasons.Add(list.Text)
                    list.btnOK.PerformClick()
                End Sub))
            ' Only the new season opens a dialog.
            Assert.Equal({"Episode List: Lost, Season 3"}, seasons)
            Assert.Equal({"S1 E1 - Pilot (1)=Lost 1x01.avi"}, app.Items("Lost/Season 1"))
            ' The deleted files drop out, and the files that remain keep the episodes matched in
            ' the first run.
            Assert.Equal({"S2 E2 - Adrift (Part 2)=Lost 2x02.avi"}, app.Items("Lost/Season 2"))
            Assert.Equal({"S3 E1 - A Tale of Two Cities=Lost 3x01.avi"}, app.Items("Lost/Season 3"))
        End Using
    End Sub

    <Fact>
    Public Sub CancelEndsTheImportAndWritesNoCatalogue()
        Using app As New Harness(Harness.Tree("Lost/Season 1/Lost 1x01.avi"))
            ' The STOP signal suspends the server process. The proxy port stays open but nothing
            ' answers, so the download hangs until it is cancelled.
            Harness.StandIn("STOP")
            Try
                Harness.Act(app.Form, Sub(f) f.btnStart.PerformClick())
                Thread.Sleep(1000)
                ' The second press of the same button during the hanging import cancels it.
                Harness.Act(app.Form, Sub(f) f.btnStart.PerformClick())
                Thread.Sleep(1000)
            Finally
                ' The suspended process is killed and a new one started on the same port, so later
                ' tests find a server that answers.
                Harness.StandIn("KILL")
                Harness.StandIn("START")
            End Try
            Assert.Equal("Start!", app.Form.btnStart.Text)
            Assert.True(app.Form.btnBrowseSource.Enabled)
            Assert.Equal("Cancelled!", app.Form.statusBar.Text)
            Assert.False(File.Exists(app.CatalogueFile))
            ' After the cancel, no dialog from the import is left showing.
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Visible And Not f Is app.Form)
        End Using
    End Sub

    <Fact>
    Public Sub NoStandInMeansTheInternetMessageAndNoCatalogue()
        Using app As New Harness(Harness.Tree("Lost/Season 1/Lost 1x01.avi"))
            ' Killing the server leaves nothing listening on the proxy port, so the first download
            ' fails at once.
            Harness.StandIn("KILL")
            Try
                app.Import(Sub() Assert.StartsWith("TVMan was unable to download information from the internet.", Harness.Message()))
            Finally
                ' The server is restarted even if the message never came, so later tests are not
                ' left without it.
                Harness.StandIn("START")
            End Try
            Assert.True(app.Form.btnBrowseSource.Enabled)
            Assert.False(File.Exists(app.CatalogueFile))
        End Using
    End Sub

End Class
