''' <summary>
''' The Episode List dialog's jobs, in the dialog a real import opens for Lost season 2, whose four
''' episodes the stand-in lists. Files are named by a letter: "a 2x01.avi" is file a, episode 1.
''' </summary>
Public Class EpisodeListTests

    ''' <summary>
    ''' Each file's episode number matches its row, so the dialog opens with rows a, b, c, d in
    ''' order and nothing else, and Seen starts as "abcd".
    ''' </summary>
    Private Shared ReadOnly abcd As String() = {"a 2x01.avi", "b 2x02.avi", "c 2x03.avi", "d 2x04.avi"}

    ''' <summary>Imports the files, lets the user work in the dialog, presses OK and returns the
    ''' catalogue's items of the season.</summary>
    Private Shared Function Import(ByVal files As String(), ByVal user As Action(Of EpisodeList), Optional ByVal rename As Boolean = False) As String()
        ' Each file goes under Lost/Season 2 of a fresh temporary tree, so every test imports
        ' exactly one season folder and meets exactly one Episode List dialog.
        Using app As New Harness(Harness.Tree(files.Select(Function(f) "Lost/Season 2/" & f).ToArray), rename:=rename)
            ' The lambda runs on the test thread while the import runs on the UI thread. OK is
            ' pressed only after the user's work, so the catalogue holds whatever the dialog
            ' showed at that moment.
            app.Import(Sub()
                           user(Harness.WaitFor(Of EpisodeList)())
                           Harness.Answer(Harness.OK)
                       End Sub)
            Return app.Items("Lost/Season 2")
        End Using
    End Function

    ''' <summary>Each row's file letter ("-" for none), then the selected row.</summary>
    Private Shared Function Seen(ByVal list As EpisodeList) As String
        ' A row with no file gives an empty Filename, and the appended "-" makes its first
        ' character "-". The selected indices follow as bare digits, so "cabd0" means rows c, a,
        ' b, d with row 0 selected. The string is built inside Act because the list belongs to the
        ' UI thread.
        Harness.Act(list, Sub(l) Seen = String.Concat(Enumerable.Range(0, l.TotalEpisodes).Select(Function(i) (l.Filename(i) & "-")(0))) & String.Concat(l.lstEpisodes.SelectedIndices.Cast(Of Integer)))
    End Function

    Private Shared Function Click(ByVal list As EpisodeList, ByVal row As Integer, ByVal button As Func(Of EpisodeList, Button)) As String
        Harness.Act(list, Sub(l)
                              ' Setting Selected adds this row to the selection. The expected
                              ' strings show that each button leaves only the moved or acted-on
                              ' row selected, or none.
                              l.lstEpisodes.Items(row).Selected = True
                              button(l).PerformClick()
                          End Sub)
        Return Seen(list)
    End Function

    ''' <summary>A mouse drag with the given button (1 left, 3 right) from one row to another.</summary>
    Private Shared Function Drag(ByVal list As EpisodeList, ByVal from As Integer, ByVal onto As Integer, ByVal button As Integer) As String
        Dim points As Point() = Nothing
        ' The points are taken 6 pixels below each row's top at x 400, so they fall inside the
        ' row. They are converted to screen coordinates on the UI thread because the external tool
        ' moves the real pointer.
        Harness.Act(list, Sub(l) points = {from, onto}.Select(Function(r) l.lstEpisodes.PointToScreen(New Point(400, l.lstEpisodes.Items(r).Bounds.Top + 6))).ToArray)
        ' The pointer moves in nine steps, interpolating Y with integer division by 8. A drag from
        ' Y 100 to Y 140 goes 100, 105, 110 and so on up to 140, with a pause between steps so the
        ' list sees a drag rather than a jump.
        Dim moves As String = String.Concat(Enumerable.Range(0, 9).Select(Function(i) "mousemove " & points(0).X & " " & (points(0).Y + (points(1).Y - points(0).Y) * i \ 8) & " sleep 0.1 "))
        ' The pointer is pressed at the start row before any move and released at the end, and
        ' WaitForExit holds the test until the whole gesture has been sent.
        Diagnostics.Process.Start("xdotool", "mousemove " & points(0).X & " " & points(0).Y & " mousedown " & button & " sleep 0.2 " & moves & "mouseup " & button).WaitForExit()
        ' This gives the UI thread time to handle the queued mouse events before Seen reads the
        ' rows.
        Thread.Sleep(500)
        Return Seen(list)
    End Function

    <Fact>
    Public Sub FirstUpDownLastMoveTheFileAndTheSelectionFollows()
        Dim steps As New List(Of String)
        Dim items As String() = Import(abcd, Sub(list)
                                                 ' From abcd, First on row 2 lifts c to the top,
                                                 ' giving "cabd0". Last on row 1 sends a to the
                                                 ' bottom, giving "cbda3". Up on row 3 gives "cbad2",
                                                 ' and Down on row 0 gives "bcad1".
                                                 steps.Add(Click(list, 2, Function(l) l.btnFirst))
                                                 steps.Add(Click(list, 1, Function(l) l.btnLast))
                                                 steps.Add(Click(list, 3, Function(l) l.btnUp))
                                                 steps.Add(Click(list, 0, Function(l) l.btnDown))
                                             End Sub)
        Assert.Equal({"cabd0", "cbda3", "cbad2", "bcad1"}, steps)
        ' The catalogue pairs each episode, in order, with the file in its row after the moves: b,
        ' c, a, d.
        Assert.Equal({"S2 E1 - Man of Science, Man of Faith=b 2x02.avi", "S2 E2 - Adrift (Part 2)=c 2x03.avi", "S2 E3 - Orientation=a 2x01.avi", "S2 E4 - Everybody Hates Hugo=d 2x04.avi"}, items)
    End Sub

    <Fact>
    Public Sub LeftDragSwapsAndRightDragShifts()
        Dim steps As New List(Of String)
        Dim items As String() = Import(abcd, Sub(list)
                                                 ' A left drag from row 0 to row 2 swaps a and c,
                                                 ' giving "cbad2". A right drag takes d out of row 3
                                                 ' and inserts it at row 1, giving "cdba1". The last
                                                 ' right drag puts it back at row 3.
                                                 steps.Add(Drag(list, 0, 2, 1))
                                                 steps.Add(Drag(list, 3, 1, 3))
                                                 steps.Add(Drag(list, 1, 3, 3))
                                             End Sub)
        Assert.Equal({"cbad2", "cdba1", "cbad3"}, steps)
        Assert.Equal("cbad", String.Concat(items.Select(Function(i) i.Split("="c)(1)(0))))
    End Sub

    <Fact>
    Public Sub SpanGivesTheFileToTheNextEmptyRowAndRenamesItOnce()
        Dim spanned As String = Nothing
        ' With no file for episode 3, the rows start as "ab-d".
        Dim items As String() = Import({"a 2x01.avi", "b 2x02.avi", "d 2x04.avi"},
            Sub(list)
                ' Span on row 0 copies a into the next empty row, 2, giving "abad0". The left drag
                ' then swaps rows 1 and 3, giving "adab3".
                spanned = Click(list, 0, Function(l) l.btnSpan) & Drag(list, 1, 3, 1)
                ' Only the two rows holding a are flagged as spanned, giving "v-v-".
                Harness.Act(list, Sub(l) spanned &= String.Concat(Enumerable.Range(0, 4).Select(Function(i) If(l.Spanned(i), "v", "-"))))
            End Sub, rename:=True)
        Assert.Equal("abad0adab3v-v-", spanned)
        ' With rename on, the spanned file is renamed once, for episode 1, and both episodes point
        ' to that one name. The swapped files take the names of the rows they ended in: d becomes
        ' the episode 2 name and b the episode 4 name.
        Assert.Equal({"S2 E1 - Man of Science, Man of Faith=02x01 - Man of Science, Man of Faith.avi", "S2 E2 - Adrift (Part 2)=02x02 - Adrift (Part 2).avi",
                      "S2 E3 - Orientation=02x01 - Man of Science, Man of Faith.avi", "S2 E4 - Everybody Hates Hugo=02x04 - Everybody Hates Hugo.avi"}, items)
    End Sub

    <Fact>
    Public Sub RemoveFileDropsAFileOnlyRowAndClearsAnEpisodeRow()
        Dim steps As New List(Of String)
        Dim items As String() = Import({"a 2x01.avi", "b 2x02.avi", "extra.avi"}, Sub(list)
                                                                                   ' Row 4 is the file-only row for extra.avi, after
                                                                                   ' the four episode rows. Removing it drops the row
                                                                                   ' entirely, leaving "ab--" with nothing selected.
                                                                                   steps.Add(Click(list, 4, Function(l) l.btnRemoveFile))
                                                                                   ' On an episode row the row stays and only its file
                                                                                   ' is cleared. Episodes with no file, and the removed
                                                                                   ' extra file, are left out of the catalogue.
                                                                                   steps.Add(Click(list, 0, Function(l) l.btnRemoveFile))
                                                                               End Sub)
        Assert.Equal({"ab--", "-b--0"}, steps)
        Assert.Equal({"S2 E2 - Adrift (Part 2)=b 2x02.avi"}, items)
    End Sub

    <Fact>
    Public Sub RemoveEpisodeTakesItsTitleOutOfTheImport()
        Dim steps As New List(Of String)
        Dim items As String() = Import({"a 2x01.avi", "b 2x02.avi", "c 2x03.avi"}, Sub(list)
                                                                                    ' Row 3 is episode 4, which has no file. Its row
                                                                                    ' goes, leaving "abc" with no selection. Removing
                                                                                    ' the episodes of rows 0 and 1 keeps their files
                                                                                    ' listed.
                                                                                    steps.Add(Click(list, 3, Function(l) l.btnRemoveEp))
                                                                                    steps.Add(Click(list, 0, Function(l) l.btnRemoveEp))
                                                                                    steps.Add(Click(list, 1, Function(l) l.btnRemoveEp))
                                                                                End Sub)
        Assert.Equal({"abc", "abc0", "abc1"}, steps)
        ' Files whose episode was removed are catalogued under their own file names. The one title
        ' left is numbered E1, as recorded here.
        Assert.Equal({"a 2x01.avi=a 2x01.avi", "b 2x02.avi=b 2x02.avi", "S2 E1 - Orientation=c 2x03.avi"}, items)
    End Sub

    <Fact>
    Public Sub RescanListsAgainAndTheImportWaitsForOK()
        Dim steps As New List(Of String)
        Dim items As String() = Import(abcd, Sub(list)
                                                 steps.Add(Click(list, 0, Function(l) l.btnRemoveFile))
                                                 ' Rescan rebuilds the rows from the files, so the
                                                 ' removed a comes back and the selection is cleared.
                                                 steps.Add(Click(list, 1, Function(l) l.btnRescan))
                                                 ' The dialog is checked again after a pause, so it
                                                 ' is still open after the rescan and waits for the
                                                 ' OK pressed later by Import.
                                                 Thread.Sleep(500)
                                                 steps.Add(list.Visible.ToString)
                                             End Sub)
        Assert.Equal({"-bcd0", "abcd", "True"}, steps)
        Assert.Equal(4, items.Length)
    End Sub

    <Fact>
    Public Sub ASecondFileForAnEpisodeIsListedAndCatalogued()
        Dim rows As String = Nothing
        ' Two files carry episode 2, and the season folder is named just "1".
        Using app As New Harness(Harness.Tree("Lost/1/Lost 1x01.avi", "Lost/1/Lost 1x02.avi", "Lost/1/Lost 1x02 alt.avi", "Lost/1/Lost 1x03.avi"))
            app.Import(Sub() Harness.Answer(Of EpisodeList)(Sub(list)
                                                                ' The file names are sorted so the comparison does
                                                                ' not depend on which of the two episode 2 files
                                                                ' gets which row.
                                                                rows = String.Join(",", Enumerable.Range(0, list.TotalEpisodes).Select(Function(i) list.Filename(i)).OrderBy(Function(f) f))
                                                                list.btnOK.PerformClick()
                                                            End Sub))
            Assert.Equal("Lost 1x01.avi,Lost 1x02 alt.avi,Lost 1x02.avi,Lost 1x03.avi", rows)
            Assert.Equal(4, app.Items("Lost/1").Length)
        End Using
    End Sub

End Class
