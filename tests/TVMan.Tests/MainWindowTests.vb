''' <summary>
''' The main window's jobs, in the window the program opens.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' The path list is read straight from the main window's list view, in display order.
    ''' </summary>
    Private Shared Function Paths(ByVal app As Harness) As String()
        Return app.Form.lstPaths.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
    End Function

    ''' <summary>Presses a button that opens a file dialog and answers the dialog with a button.</summary>
    Private Shared Sub Browse(ByVal opener As Button, ByVal answer As String)
        ' BeginInvoke queues the click and returns at once. The click opens a modal file dialog on
        ' the UI thread, so an Invoke would not return until that dialog closed.
        opener.BeginInvoke(New MethodInvoker(AddressOf opener.PerformClick))
        ' The first visible window that is not the main window is taken as the file dialog. Its
        ' button is found by text anywhere among its nested controls.
        Harness.Answer(Of Form)(Sub(d) CType(Controls(d).First(Function(c) c.Text = answer), Button).PerformClick(), Function(f) Not TypeOf f Is mainForm)
        ' The button's handler goes on once the dialog has gone.
        Harness.Act(opener, Sub(b) b.Refresh())
    End Sub

    Private Shared Function Controls(ByVal parent As Control) As IEnumerable(Of Control)
        ' The walk is depth-first: each control comes before its own descendants, and every level
        ' is searched.
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    <Fact>
    Public Sub StartShowsTheSettings()
        ' Every setting the harness can write is turned on or given, so each field below must come
        ' from settings.xml and not from a default.
        Using app As New Harness(Harness.Tree("Lost/a.avi"), rename:=True, capitalise:=True, art:=True, pattern:="<show> <epnumx>")
            Assert.Equal({app.Root}, Paths(app))
            Assert.Equal("avi, mpg, mpeg", app.Form.txtExtensions.Text)
            Assert.Equal(app.CatalogueFile, app.Form.txtXMLPath.Text)
            Assert.Equal("<show> <epnumx>", app.Form.txtRename.Text)
            Assert.True(app.Form.chkRename.Checked And app.Form.chkCapitalise.Checked And app.Form.chkEpisodeCoverart.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub StartWithoutSettingsSaysSoAndShowsTheDefaults()
        Using app As New Harness(Nothing)
            Assert.StartsWith("The settings.xml file does not exist.", Harness.Message())
            ' With no settings.xml, loading stops at the message. The wait lets loading finish
            ' after the message is closed, before the defaults are read.
            Harness.WaitFor(Of mainForm)(Function(f) f.txtRename.ContextMenu IsNot Nothing)
            Assert.Empty(Paths(app))
            Assert.Equal("avi, mpg, mpeg", app.Form.txtExtensions.Text)
            Assert.Equal("c:\tv.xml", app.Form.txtXMLPath.Text)
            Assert.Equal("<seasonxx>x<epnumxx> - <eptitle>", app.Form.txtRename.Text)
            Assert.False(app.Form.chkRename.Checked Or app.Form.chkEpisodeCoverart.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub AddPathListsAFolderOnce()
        Dim other As String = Harness.Tree("Lost/a.avi")
        Using app As New Harness(Harness.Tree("Lost/a.avi"))
            ' The same folder is chosen twice, and the second choice adds nothing.
            For Each run As Integer In {1, 2}
                Harness.Act(app.Form, Sub(f) f.sourceBrowse.SelectedPath = other)
                Browse(app.Form.btnBrowseSource, "OK")
            Next
            Assert.Equal({app.Root, other}, Paths(app))
        End Using
    End Sub

    <Fact>
    Public Sub RemoveTakesTheSelectedPathOff()
        Using app As New Harness(Harness.Tree("Lost/a.avi"))
            Harness.Act(app.Form, Sub(f)
                                      f.lstPaths.Items(0).Selected = True
                                      f.btnRemove.PerformClick()
                                  End Sub)
            Assert.Empty(Paths(app))
        End Using
    End Sub

    <Fact>
    Public Sub SaveAsMakesTheChosenFileTheSavePath()
        Using app As New Harness(Harness.Tree("Lost/a.avi"))
            Dim chosen As String = Path.Combine(app.Root, "chosen.xml")
            ' The file name is set before the dialog opens, so pressing Save returns that path
            ' unchanged.
            Harness.Act(app.Form, Sub(f) f.saveXMLFile.FileName = chosen)
            Browse(app.Form.btnSave, "Save")
            Assert.Equal(chosen, app.Form.txtXMLPath.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RenameMenuPutsEachTokenInPlaceOfTheSelection()
        Dim seen As New List(Of String)
        Using app As New Harness(Harness.Tree("Lost/a.avi"))
            Harness.Act(app.Form, Sub(f)
                                      For Each token As MenuItem In f.mnuRename.MenuItems
                                          ' The text is reset to "[x]" with the x selected before
                                          ' each token, so each token replaces that one character.
                                          f.txtRename.Text = "[x]"
                                          f.txtRename.Select(1, 1)
                                          token.PerformClick()
                                          seen.Add(f.txtRename.Text & f.txtRename.SelectionStart)
                                      Next
                                  End Sub)
        End Using
        ' The caret lands right after the inserted token. "[" plus the 10 characters of
        ' "<seasonxx>" gives 11, and "[" plus "<show>" gives 7. The menu order is the order listed
        ' here.
        Assert.Equal({"[<seasonxx>]11", "[<seasonx>]10", "[<epnumxx>]10", "[<epnumx>]9", "[<eptitle>]10", "[<show>]7"}, seen)
    End Sub

    <Fact>
    Public Sub StartWithNoPathAsksForOne()
        Using app As New Harness(Harness.Tree("Lost/a.avi"))
            ' With no source path, Start only shows the message. The window stays ready: the
            ' button is still "Start!" and browsing stays enabled.
            Harness.Act(app.Form, Sub(f) f.lstPaths.Items.Clear())
            app.Import(Sub() Assert.Equal("Please add a path to your TV Episodes first.", Harness.Message()))
            Assert.Equal("Start!", app.Form.btnStart.Text)
            Assert.True(app.Form.btnBrowseSource.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub StartWithNoSavePathAsksForOne()
        Using app As New Harness(Harness.Tree("Lost/a.avi"))
            ' An empty save path stops Start in the same way, before any folder is read.
            Harness.Act(app.Form, Sub(f) f.txtXMLPath.Text = "")
            app.Import(Sub() Assert.Equal("Please enter the path to the TV database XML file.", Harness.Message()))
            Assert.Equal("Start!", app.Form.btnStart.Text)
        End Using
    End Sub

End Class
