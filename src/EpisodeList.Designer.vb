Partial Class EpisodeList
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblmatch As System.Windows.Forms.Label
    Friend WithEvents lstEpisodes As System.Windows.Forms.ListView
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnLast As System.Windows.Forms.Button
    Friend WithEvents colEpisode As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFilename As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnSkip As System.Windows.Forms.Button
    Friend WithEvents btnSpan As System.Windows.Forms.Button
    Friend WithEvents btnRemoveFile As System.Windows.Forms.Button
    Friend WithEvents btnRemoveEp As System.Windows.Forms.Button
    Friend WithEvents btnRescan As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblmatch = New System.Windows.Forms.Label
        Me.lstEpisodes = New System.Windows.Forms.ListView
        Me.colEpisode = New System.Windows.Forms.ColumnHeader
        Me.colFilename = New System.Windows.Forms.ColumnHeader
        Me.btnFirst = New System.Windows.Forms.Button
        Me.btnUp = New System.Windows.Forms.Button
        Me.btnDown = New System.Windows.Forms.Button
        Me.btnLast = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnSkip = New System.Windows.Forms.Button
        Me.btnSpan = New System.Windows.Forms.Button
        Me.btnRemoveFile = New System.Windows.Forms.Button
        Me.btnRemoveEp = New System.Windows.Forms.Button
        Me.btnRescan = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblmatch
        '
        Me.lblmatch.Location = New System.Drawing.Point(5, 6)
        Me.lblmatch.Name = "lblmatch"
        Me.lblmatch.Size = New System.Drawing.Size(335, 17)
        Me.lblmatch.TabIndex = 0
        Me.lblmatch.Text = "Match the file with the correct episode:"
        '
        'lstEpisodes
        '
        Me.lstEpisodes.AllowDrop = True
        Me.lstEpisodes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstEpisodes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colEpisode, Me.colFilename})
        Me.lstEpisodes.FullRowSelect = True
        Me.lstEpisodes.GridLines = True
        Me.lstEpisodes.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstEpisodes.HideSelection = False
        Me.lstEpisodes.Location = New System.Drawing.Point(8, 33)
        Me.lstEpisodes.MultiSelect = False
        Me.lstEpisodes.Name = "lstEpisodes"
        Me.lstEpisodes.Size = New System.Drawing.Size(681, 251)
        Me.lstEpisodes.TabIndex = 1
        Me.lstEpisodes.View = System.Windows.Forms.View.Details
        '
        'colEpisode
        '
        Me.colEpisode.Text = "Episode"
        Me.colEpisode.Width = 329
        '
        'colFilename
        '
        Me.colFilename.Text = "Filename"
        Me.colFilename.Width = 325
        '
        'btnFirst
        '
        Me.btnFirst.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFirst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFirst.Location = New System.Drawing.Point(699, 33)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.Size = New System.Drawing.Size(54, 45)
        Me.btnFirst.TabIndex = 2
        Me.btnFirst.Text = "First"
        '
        'btnUp
        '
        Me.btnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnUp.Location = New System.Drawing.Point(699, 101)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(54, 45)
        Me.btnUp.TabIndex = 3
        Me.btnUp.Text = "Up"
        '
        'btnDown
        '
        Me.btnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDown.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDown.Location = New System.Drawing.Point(699, 169)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(54, 45)
        Me.btnDown.TabIndex = 4
        Me.btnDown.Text = "Down"
        '
        'btnLast
        '
        Me.btnLast.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLast.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnLast.Location = New System.Drawing.Point(699, 237)
        Me.btnLast.Name = "btnLast"
        Me.btnLast.Size = New System.Drawing.Size(54, 45)
        Me.btnLast.TabIndex = 5
        Me.btnLast.Text = "Last"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(615, 300)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        '
        'btnSkip
        '
        Me.btnSkip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSkip.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSkip.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSkip.Location = New System.Drawing.Point(531, 300)
        Me.btnSkip.Name = "btnSkip"
        Me.btnSkip.TabIndex = 7
        Me.btnSkip.Text = "Skip"
        '
        'btnSpan
        '
        Me.btnSpan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSpan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSpan.Location = New System.Drawing.Point(406, 300)
        Me.btnSpan.Name = "btnSpan"
        Me.btnSpan.Size = New System.Drawing.Size(116, 23)
        Me.btnSpan.TabIndex = 8
        Me.btnSpan.Text = "Span episodes"
        '
        'btnRemoveFile
        '
        Me.btnRemoveFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemoveFile.Location = New System.Drawing.Point(302, 300)
        Me.btnRemoveFile.Name = "btnRemoveFile"
        Me.btnRemoveFile.Size = New System.Drawing.Size(96, 23)
        Me.btnRemoveFile.TabIndex = 9
        Me.btnRemoveFile.Text = "Remove file"
        '
        'btnRemoveEp
        '
        Me.btnRemoveEp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveEp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemoveEp.Location = New System.Drawing.Point(176, 300)
        Me.btnRemoveEp.Name = "btnRemoveEp"
        Me.btnRemoveEp.Size = New System.Drawing.Size(118, 23)
        Me.btnRemoveEp.TabIndex = 10
        Me.btnRemoveEp.Text = "Remove episode"
        '
        'btnRescan
        '
        Me.btnRescan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRescan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRescan.Location = New System.Drawing.Point(8, 300)
        Me.btnRescan.Name = "btnRescan"
        Me.btnRescan.Size = New System.Drawing.Size(131, 23)
        Me.btnRescan.TabIndex = 11
        Me.btnRescan.Text = "Rescan episode list"
        '
        'EpisodeList
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.CancelButton = Me.btnSkip
        Me.ClientSize = New System.Drawing.Size(762, 358)
        Me.Controls.Add(Me.btnRescan)
        Me.Controls.Add(Me.btnRemoveEp)
        Me.Controls.Add(Me.btnRemoveFile)
        Me.Controls.Add(Me.btnSpan)
        Me.Controls.Add(Me.btnSkip)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnLast)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnFirst)
        Me.Controls.Add(Me.lstEpisodes)
        Me.Controls.Add(Me.lblmatch)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(770, 388)
        Me.Name = "EpisodeList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Episode List"
        Me.ResumeLayout(False)

    End Sub

End Class
