''' <summary>
''' Form for matching episode titles to filenames in a two-column list: the first cell of a row
''' holds an episode title, the second a filename, and a row may hold either or both. Filenames move
''' between rows through the Move methods, the buttons, span marking and drag and drop, while titles
''' stay on their rows. Most methods index SubItems(1), so the add paths always give a new row its
''' second cell. Span marks rows Violet and Spanned reads that colour back, so the drag highlight
''' code restores each row's colour from its filename cell. OK and Skip set CloseState before
''' closing, and Remove Episode and Rescan call into myCaller, which must be set first.
''' </summary>
Public Class EpisodeList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Set True by the OK button and False by Skip, so a caller can read through CloseState which
    ''' button closed the form.
    ''' </summary>
    Private bCloseState As Boolean = False

    ''' <summary>
    ''' Untyped, so it passes an Object; the setter runs CBool, which throws for a value that cannot
    ''' convert, such as the string "abc".
    ''' </summary>
    Public Property CloseState()
        Get
            Return bCloseState
        End Get
        Set(ByVal Value)
            bCloseState = CBool(Value)
        End Set
    End Property

    ''' <summary>
    ''' Default property, so an instance indexed directly, as list(2), reads or writes row 2's
    ''' filename cell. The getter returns "" for a row that does not exist, the same as for a row
    ''' with no file, while the setter throws on a bad index.
    ''' </summary>
    Default Public Property Filename(ByVal listPosition As Integer)
        Get
            Try
                Return lstEpisodes.Items(listPosition).SubItems(1).Text
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal Value)
            lstEpisodes.Items(listPosition).SubItems(1).Text = CStr(Value)
        End Set
    End Property

    ''' <summary>
    ''' "" means either a file-only row or an index past the end, and the Remove Episode button
    ''' relies on "" to mean no episode.
    ''' </summary>
    Public ReadOnly Property Episode(ByVal listPosition As Integer)
        Get
            Try
                Return lstEpisodes.Items(listPosition).SubItems(0).Text
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Counts every row, file-only rows included, not only rows with a title.
    ''' </summary>
    Public ReadOnly Property TotalEpisodes()
        Get
            Try
                Return lstEpisodes.Items.Count
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Used by the Remove Episode and Rescan buttons with no Nothing check, so it must be assigned
    ''' before the form is used.
    ''' </summary>
    Public myCaller As mainForm

    ''' <summary>
    ''' Adds the empty filename cell as well, so SubItems(1), which the Move, Insert and drag code
    ''' read, exists on the new row.
    ''' </summary>
    Public Sub AddEpisode(ByVal value As String)
        lstEpisodes.Items.Add(value)
        lstEpisodes.Items(lstEpisodes.Items.Count - 1).SubItems.Add("")
    End Sub

    ''' <summary>
    ''' Appends a file-only row: an empty title cell with the filename in the second cell.
    ''' </summary>
    Public Sub AddFilename(ByVal value As String)
        lstEpisodes.Items.Add("")
        lstEpisodes.Items(lstEpisodes.Items.Count - 1).SubItems.Add(value)
    End Sub

    ''' <summary>
    ''' If the row does not exist the exception sends the filename to a new file-only row at the end
    ''' instead, so with three rows a call for position 7 fills new row 3.
    ''' </summary>
    Public Sub AddFilenameAt(ByVal listPosition As Integer, ByVal value As String)
        Try
            lstEpisodes.Items(listPosition).SubItems(1).Text = value
        Catch ex As Exception
            lstEpisodes.Items.Add("")
            lstEpisodes.Items(lstEpisodes.Items.Count - 1).SubItems.Add(value)
        End Try
    End Sub

    ''' <summary>
    ''' Swaps only the filename cells of this row and the next, leaving titles in place; on the last
    ''' row, or past it, nothing happens.
    ''' </summary>
    Public Sub MoveDown(ByVal listPosition As Integer)
        If lstEpisodes.Items.Count - 1 <= listPosition Then Exit Sub
        Dim tmp As String = lstEpisodes.Items(listPosition + 1).SubItems(1).Text
        lstEpisodes.Items(listPosition + 1).SubItems(1).Text = lstEpisodes.Items(listPosition).SubItems(1).Text
        lstEpisodes.Items(listPosition).SubItems(1).Text = tmp
    End Sub

    ''' <summary>
    ''' Mirror of MoveDown: swaps with the row above, and does nothing at row 0.
    ''' </summary>
    Public Sub MoveUp(ByVal listPosition As Integer)
        If listPosition <= 0 Then Exit Sub
        Dim tmp As String = lstEpisodes.Items(listPosition - 1).SubItems(1).Text
        lstEpisodes.Items(listPosition - 1).SubItems(1).Text = lstEpisodes.Items(listPosition).SubItems(1).Text
        lstEpisodes.Items(listPosition).SubItems(1).Text = tmp
    End Sub

    ''' <summary>
    ''' Carries the filename at listPosition to row 0 and shifts the filenames above it down one
    ''' row, leaving rows below untouched. With filenames a, b, c, d and listPosition 2, tmp3 is c,
    ''' row 0 becomes c and the loop passes a and then b along, giving c, a, b, d.
    ''' </summary>
    Public Sub MoveFirst(ByVal listPosition As Integer)
        Dim tmp As String
        Dim item As ListViewItem
        Dim iCount As Integer
        If listPosition = 0 Then Exit Sub
        Dim tmp2 As String
        Dim tmp3 As String = lstEpisodes.Items(listPosition).SubItems(1).Text
        iCount = 0
        For Each item In lstEpisodes.Items
            If iCount = 0 Then
                tmp = item.SubItems(1).Text
                item.SubItems(1).Text = tmp3
            Else
                If iCount <= listPosition Then
                    tmp2 = item.SubItems(1).Text
                    item.SubItems(1).Text = tmp
                    tmp = tmp2
                End If
            End If
            iCount = iCount + 1
        Next
    End Sub

    ''' <summary>
    ''' Carries the filename at listPosition to the last row and shifts the ones below it up one,
    ''' walking from the bottom so each old value is saved in tmp before it is overwritten. With a,
    ''' b, c, d and listPosition 1 the result is a, c, d, b.
    ''' </summary>
    Public Sub MoveLast(ByVal listPosition As Integer)
        If lstEpisodes.Items.Count - 1 <= listPosition Then Exit Sub
        Dim tmp2 As String = lstEpisodes.Items(listPosition).SubItems(1).Text
        Dim tmp As String
        For i As Integer = lstEpisodes.Items.Count - 1 To 0 Step -1
            If i = lstEpisodes.Items.Count - 1 Then
                tmp = lstEpisodes.Items(i).SubItems(1).Text
                lstEpisodes.Items(i).SubItems(1).Text = tmp2
            ElseIf i >= listPosition Then
                Dim tmp3 As String = lstEpisodes.Items(i).SubItems(1).Text
                lstEpisodes.Items(i).SubItems(1).Text = tmp
                tmp = tmp3
            End If
        Next
    End Sub

    ''' <summary>
    ''' Past the end, a file-only row is appended. An empty slot at listPosition is filled in place.
    ''' Otherwise filenames from listPosition down shift one row, and a filename pushed out of the
    ''' last row goes on a new file-only row at the end.
    ''' </summary>
    Public Sub InsertFilenameAt(ByVal listPosition As Integer, ByVal value As String)
        Dim tmp2 As String
        Dim tmp As String
        Dim item As ListViewItem
        Dim iCount As Integer
        If lstEpisodes.Items.Count <= listPosition Then
            AddFilename(value)
            MoveDown(listPosition)
        Else
            If lstEpisodes.Items(listPosition).SubItems(1).Text = "" Then
                lstEpisodes.Items(listPosition).SubItems(1).Text = value
            Else
                ' Walks all rows, writing value at listPosition and passing each displaced
                ' filename to the next row in tmp. With a, b, c, listPosition 1 and value x the
                ' rows become a, x, b, and c is left in tmp.
                iCount = 0
                For Each item In lstEpisodes.Items
                    If iCount = listPosition Then
                        tmp = item.SubItems(1).Text
                        item.SubItems(1).Text = value
                    Else
                        If iCount > listPosition Then
                            tmp2 = item.SubItems(1).Text
                            item.SubItems(1).Text = tmp
                            tmp = tmp2
                        End If
                    End If

                    iCount = iCount + 1
                Next
                ' tmp now holds the last row's old filename; if that row had no file, no new row
                ' is needed.
                If tmp <> "" Then AddFilename(tmp)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the first selected row is moved. The row above is then selected so the selection
    ''' follows the moved filename; at row 0 MoveUp does nothing and the selection stays.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        If lstEpisodes.SelectedIndices.Count <= 0 Then Exit Sub
        MoveUp(lstEpisodes.SelectedIndices(0))
        lstEpisodes.Focus()
        If lstEpisodes.SelectedIndices(0) > 0 Then _
            lstEpisodes.Items(lstEpisodes.SelectedIndices(0) - 1).Selected = True
    End Sub

    ''' <summary>
    ''' Same as btnUp_Click but downwards; on the last row the filename stays and no other row is
    ''' selected.
    ''' </summary>
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        If lstEpisodes.SelectedIndices.Count <= 0 Then Exit Sub
        MoveDown(lstEpisodes.SelectedIndices(0))
        lstEpisodes.Focus()
        If lstEpisodes.Items.Count - 1 > lstEpisodes.SelectedIndices(0) Then _
            lstEpisodes.Items(lstEpisodes.SelectedIndices(0) + 1).Selected = True
    End Sub

    ''' <summary>
    ''' After MoveFirst the chosen filename is in row 0, so row 0 is selected.
    ''' </summary>
    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        If lstEpisodes.SelectedIndices.Count <= 0 Then Exit Sub
        MoveFirst(lstEpisodes.SelectedIndices(0))
        lstEpisodes.Focus()
        lstEpisodes.Items(0).Selected = True
    End Sub

    ''' <summary>
    ''' After MoveLast the chosen filename is in the last row, which is selected.
    ''' </summary>
    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        If lstEpisodes.SelectedIndices.Count <= 0 Then Exit Sub
        MoveLast(lstEpisodes.SelectedIndices(0))
        lstEpisodes.Focus()
        lstEpisodes.Items(lstEpisodes.Items.Count - 1).Selected = True
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        bCloseState = True
        Me.Close()
    End Sub

    Public Sub ClearList()
        Try
            lstEpisodes.Items.Clear()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnSkip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSkip.Click
        bCloseState = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the selected row's filename into the first row below it that has no filename, and
    ''' colours every cell of both rows Violet so Spanned reports them. Rows with files that lie
    ''' between set the selected row back to White, so if no empty row follows it ends White, and on
    ''' the last row it stays Violet alone. With rows e1:f1, e2:f2 and e3 with no file, selecting
    ''' row 0 puts f1 on e3 and marks rows 0 and 2.
    ''' </summary>
    Private Sub btnSpan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpan.Click
        If lstEpisodes.SelectedIndices.Count <= 0 Then Exit Sub
        Dim listPosition As Integer = lstEpisodes.SelectedIndices(0)
        Dim iCount As Integer = 0
        Dim tmp As String

        Dim item As ListViewItem
        For Each item In lstEpisodes.Items
            If iCount = listPosition Then
                tmp = item.SubItems(1).Text
                Dim lvi As ListViewItem.ListViewSubItem
                For Each lvi In item.SubItems
                    lvi.BackColor = Color.Violet
                Next
            Else
                If iCount > listPosition Then
                    If item.SubItems(1).Text = "" Then
                        item.SubItems(1).Text = tmp
                        Dim lvi As ListViewItem.ListViewSubItem
                        For Each lvi In item.SubItems
                            lvi.BackColor = Color.Violet
                        Next
                        ' A row with a file on the way may have reset the selected row to White.
                        For Each lvi In lstEpisodes.Items(listPosition).SubItems
                            lvi.BackColor = Color.Violet
                        Next
                        ' Only the first empty row below is filled.
                        Exit For
                    Else
                        Dim lvi As ListViewItem.ListViewSubItem
                        For Each lvi In lstEpisodes.Items(listPosition).SubItems
                            lvi.BackColor = Color.White
                        Next
                    End If
                End If
            End If
            iCount = iCount + 1
        Next
    End Sub

    ''' <summary>
    ''' Colours are compared by their ToString text, so only the named Violet that Span sets
    ''' matches, not an equal colour built from ARGB values; an index past the end throws.
    ''' </summary>
    Public Function Spanned(ByVal index As Integer) As Boolean
        If lstEpisodes.Items(index).SubItems(0).BackColor.ToString = Color.Violet.ToString Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A file-only row is deleted outright, since clearing its filename would leave a row with
    ''' neither cell filled; otherwise only the filename is cleared and the episode keeps its row.
    ''' </summary>
    Private Sub btnRemoveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveFile.Click
        If lstEpisodes.SelectedIndices.Count <= 0 Then Exit Sub
        Dim listPosition As Integer = lstEpisodes.SelectedIndices(0)
        If lstEpisodes.Items(listPosition).SubItems(0).Text = "" Then
            lstEpisodes.Items.RemoveAt(listPosition)
            Exit Sub
        End If
        lstEpisodes.Items(listPosition).SubItems(1).Text = ""

    End Sub

    Private Sub btnRemoveEp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveEp.Click
        If lstEpisodes.SelectedIndices.Count <= 0 Then Exit Sub
        Dim listPosition As Integer = lstEpisodes.SelectedIndices(0)
        ' EpisodeTitles holds the episode rows' titles only, so the episode's index there counts the
        ' episode rows above it. A file-only row has no episode, and -1 drops nothing.
        Dim episodeIndex As Integer = -1
        ' The index is counted before the row changes, because afterwards Episode(listPosition)
        ' would read "". With titled rows at 0 and 2 and a file-only row at 1, selecting row 2
        ' gives episodeIndex 1.
        If Episode(listPosition) <> "" Then
            For i As Integer = 0 To listPosition
                If Episode(i) <> "" Then episodeIndex += 1
            Next
        End If
        ' A row with no file goes entirely; one with a file stays as a file-only row.
        If lstEpisodes.Items(listPosition).SubItems(1).Text = "" Then
            lstEpisodes.Items.RemoveAt(listPosition)
        Else
            lstEpisodes.Items(listPosition).SubItems(0).Text = ""
        End If
        ' delete episode from list
        myCaller.RemoveEpisode(episodeIndex)
        ' select next item
        If lstEpisodes.Items.Count - 1 < listPosition Then Exit Sub
        ' The same position now holds the next row when this one was deleted, or this row again
        ' when only its title was cleared; if the deleted row was last, the guard above leaves
        ' nothing selected.
        lstEpisodes.Items(listPosition).Selected = True
    End Sub

    Private Sub btnRescan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRescan.Click
        Me.Hide()
        myCaller.ListEpisodes(myCaller.seasonRootDir)
        Me.Show()
    End Sub

    ''' <summary>
    ''' Records the button that started the drag: "left" makes a drop swap filenames and "right"
    ''' makes it shift them; it is set back to Nothing after each drop.
    ''' </summary>
    Private dragClick As String

    Private Sub lstEpisodes_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstEpisodes.ItemDrag
        If e.Button = MouseButtons.Left Then
            dragClick = "left"
        ElseIf e.Button = MouseButtons.Right Then
            dragClick = "right"
        End If
        ' The item itself is the drag data; DragDrop asks for it by its full type name, the format
        ' the data object registers for it.
        Me.DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    Private Sub lstEpisodes_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstEpisodes.DragEnter
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub lstEpisodes_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstEpisodes.DragDrop
        Dim pt As Point
        ' e.X and e.Y are screen coordinates, converted to list coordinates for GetItemAt.
        pt = lstEpisodes.PointToClient(New Point(e.X, e.Y))
        Dim x As Integer = pt.X
        Dim y As Integer = pt.Y

        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", False) Then
            Dim item As ListViewItem = _
                CType(e.Data.GetData("System.Windows.Forms.ListViewItem"), _
                ListViewItem)

            Dim itemhovered As ListViewItem = CType(sender, ListView).GetItemAt(x, y)
            ' A drop on empty space targets the dragged row itself, so both the swap and the shift
            ' leave every filename where it was.
            If itemhovered Is Nothing Then itemhovered = item

            If dragClick = "left" Then
                Dim tmp As String = itemhovered.SubItems(1).Text
                lstEpisodes.Items(itemhovered.Index).SubItems(1).Text = item.SubItems(1).Text
                lstEpisodes.Items(item.Index).SubItems(1).Text = tmp
            ElseIf dragClick = "right" Then
                Dim tmp As String = lstEpisodes.Items(item.Index).SubItems(1).Text
                Dim tmp2 As String
                Dim iCount As Integer = 0
                ' Dragged below the target: the dragged filename goes into the target row and the
                ' filenames from there down to the dragged row shift down one. Dragging row 3 onto
                ' row 1 of a, b, c, d gives a, d, b, c.
                If item.Index > itemhovered.Index Then
                    For Each listviewitm As ListViewItem In lstEpisodes.Items
                        If iCount = itemhovered.Index Then
                            tmp2 = listviewitm.SubItems(1).Text
                            listviewitm.SubItems(1).Text = tmp
                        ElseIf iCount > itemhovered.Index And iCount <= item.Index Then
                            Dim tmp3 As String = listviewitm.SubItems(1).Text
                            listviewitm.SubItems(1).Text = tmp2
                            tmp2 = tmp3
                        End If
                        iCount = iCount + 1
                    Next
                Else
                    ' Dragged above the target: each row from the dragged one up to the one before
                    ' the target takes the next row's filename, read before the loop reaches and
                    ' overwrites it, and the target gets the dragged filename. Dragging row 0 onto
                    ' row 2 of a, b, c, d gives b, c, a, d.
                    For Each listviewitm As ListViewItem In lstEpisodes.Items
                        If iCount >= item.Index And iCount < itemhovered.Index Then
                            Dim tmp3 As String = lstEpisodes.Items(iCount + 1).SubItems(1).Text
                            listviewitm.SubItems(1).Text = tmp3
                        ElseIf iCount = itemhovered.Index Then
                            listviewitm.SubItems(1).Text = tmp
                        End If
                        iCount = iCount + 1
                    Next
                End If
            End If
            dragClick = Nothing
            ' Clears the drag highlight on both rows by restoring each from its filename cell,
            ' which keeps any Violet span mark.
            ResetListviewitemColor(item)
            ResetListviewitemColor(itemhovered)
            itemhovered.Selected = True
        End If
    End Sub

    ''' <summary>
    ''' The row's colour is its episode cell's, which Spanned reads, so a row gets back its filename
    ''' cell's colour: Violet where Span marked it.
    ''' </summary>
    Private Sub ResetListviewColor()
        Dim lvAfter As ListViewItem
        For Each lvAfter In lstEpisodes.Items
            Dim backColor As Color = lvAfter.BackColor
            If Not backColor.Equals(Color.Empty) Then
                lvAfter.BackColor = lvAfter.SubItems(1).BackColor
                lvAfter.ForeColor = Color.Empty
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike ResetListviewColor, this resets the one row whatever its colour.
    ''' </summary>
    Private Sub ResetListviewitemColor(ByVal item As ListViewItem)
        item.BackColor = item.SubItems(1).BackColor
        item.ForeColor = Color.Empty
    End Sub

    ''' <summary>
    ''' distanceBottom is measured from the bottom edge. In the lower half it scrolls
    ''' the next row into view, and in the upper half the previous one. With height 251 and y 200,
    ''' distanceBottom is 51, so the list scrolls down.
    ''' </summary>
    Private Sub lstEpisodes_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstEpisodes.DragOver
        If TypeOf (sender) Is ListView Then
            Dim lv As ListView = CType(sender, ListView)
            Dim distanceBottom As Integer = lv.Height - lv.PointToClient(New Point(e.X, e.Y)).Y
            ' Both tests are strict, so at exactly half the height neither scroll runs: with
            ' height 250 and distanceBottom 125 nothing scrolls.
            If (distanceBottom < lv.Height / 2) And (distanceBottom > 0) Then
                Dim itemAbove As ListViewItem = lv.GetItemAt(lv.PointToClient(New Point(e.X, e.Y)).X, lv.PointToClient(New Point(e.X, e.Y)).Y)
                If itemAbove IsNot Nothing AndAlso lv.Items.Count - 1 > itemAbove.Index Then
                    lv.EnsureVisible(itemAbove.Index + 1)
                End If
            End If
            If (distanceBottom > lv.Height / 2) And (distanceBottom < lv.Height) Then
                Dim itemBelow As ListViewItem = lv.GetItemAt(lv.PointToClient(New Point(e.X, e.Y)).X, lv.PointToClient(New Point(e.X, e.Y)).Y)
                If itemBelow IsNot Nothing AndAlso itemBelow.Index >= 1 Then
                    lv.EnsureVisible(itemBelow.Index - 1)
                End If
            End If

            ' Highlights the row under the pointer. The full reset runs only when the pointer
            ' reaches a row not already highlighted, so the previous row's highlight clears and
            ' only one row at a time shows Highlight.
            Dim pt As Point
            pt = New Point(e.X, e.Y)
            pt = lv.PointToClient(pt)
            Dim item As ListViewItem = lv.GetItemAt(pt.X, pt.Y)
            If item IsNot Nothing AndAlso item.BackColor.Equals(SystemColors.Highlight) = False Then
                ResetListviewColor()
                item.BackColor = SystemColors.Highlight
                item.ForeColor = SystemColors.HighlightText
            End If
        End If
    End Sub

End Class
