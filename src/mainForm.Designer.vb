Partial Class mainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnBrowseSource As System.Windows.Forms.Button
    Friend WithEvents sourceBrowse As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtExtensions As System.Windows.Forms.TextBox
    Friend WithEvents lblExtensions As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents txtXMLPath As System.Windows.Forms.TextBox
    Friend WithEvents statusBar As System.Windows.Forms.StatusBar
    Friend WithEvents lstPaths As System.Windows.Forms.ListView
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents colSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents saveXMLFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents lblSaveTo As System.Windows.Forms.Label
    Friend WithEvents txtRename As System.Windows.Forms.TextBox
    Friend WithEvents chkRename As System.Windows.Forms.CheckBox
    Friend WithEvents mnuRename As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuSeasonxx As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSeasonx As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEpxx As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEpx As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEpTitle As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowName As System.Windows.Forms.MenuItem
    Friend WithEvents chkEpisodeCoverart As System.Windows.Forms.CheckBox
    Friend WithEvents chkRescan As System.Windows.Forms.CheckBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents chkCapitalise As System.Windows.Forms.CheckBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(mainForm))
        Me.btnBrowseSource = New System.Windows.Forms.Button()
        Me.sourceBrowse = New System.Windows.Forms.FolderBrowserDialog()
        Me.txtExtensions = New System.Windows.Forms.TextBox()
        Me.lblExtensions = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.txtXMLPath = New System.Windows.Forms.TextBox()
        Me.statusBar = New System.Windows.Forms.StatusBar()
        Me.lstPaths = New System.Windows.Forms.ListView()
        Me.colSource = New System.Windows.Forms.ColumnHeader()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.saveXMLFile = New System.Windows.Forms.SaveFileDialog()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.lblSaveTo = New System.Windows.Forms.Label()
        Me.txtRename = New System.Windows.Forms.TextBox()
        Me.chkRename = New System.Windows.Forms.CheckBox()
        Me.mnuRename = New System.Windows.Forms.ContextMenu()
        Me.mnuSeasonxx = New System.Windows.Forms.MenuItem()
        Me.mnuSeasonx = New System.Windows.Forms.MenuItem()
        Me.mnuEpxx = New System.Windows.Forms.MenuItem()
        Me.mnuEpx = New System.Windows.Forms.MenuItem()
        Me.mnuEpTitle = New System.Windows.Forms.MenuItem()
        Me.mnuShowName = New System.Windows.Forms.MenuItem()
        Me.chkEpisodeCoverart = New System.Windows.Forms.CheckBox()
        Me.chkRescan = New System.Windows.Forms.CheckBox()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.chkCapitalise = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btnBrowseSource
        '
        Me.btnBrowseSource.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnBrowseSource.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowseSource.Location = New System.Drawing.Point(380, 20)
        Me.btnBrowseSource.Name = "btnBrowseSource"
        Me.btnBrowseSource.Size = New System.Drawing.Size(92, 23)
        Me.btnBrowseSource.TabIndex = 1
        Me.btnBrowseSource.Text = "Add Path..."
        '
        'sourceBrowse
        '
        Me.sourceBrowse.Description = "Select the source folder for all your TV Episodes"
        Me.sourceBrowse.ShowNewFolderButton = False
        '
        'txtExtensions
        '
        Me.txtExtensions.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtExtensions.Location = New System.Drawing.Point(113, 114)
        Me.txtExtensions.Name = "txtExtensions"
        Me.txtExtensions.Size = New System.Drawing.Size(259, 22)
        Me.txtExtensions.TabIndex = 6
        Me.txtExtensions.Text = "avi, mpg, mpeg"
        '
        'lblExtensions
        '
        Me.lblExtensions.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.lblExtensions.Location = New System.Drawing.Point(11, 115)
        Me.lblExtensions.Name = "lblExtensions"
        Me.lblExtensions.Size = New System.Drawing.Size(98, 17)
        Me.lblExtensions.TabIndex = 7
        Me.lblExtensions.Text = "File extensions:"
        Me.lblExtensions.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnSave
        '
        Me.btnSave.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.Location = New System.Drawing.Point(380, 147)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(92, 23)
        Me.btnSave.TabIndex = 8
        Me.btnSave.Text = "Save As..."
        '
        'txtXMLPath
        '
        Me.txtXMLPath.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtXMLPath.Location = New System.Drawing.Point(113, 146)
        Me.txtXMLPath.Name = "txtXMLPath"
        Me.txtXMLPath.Size = New System.Drawing.Size(259, 22)
        Me.txtXMLPath.TabIndex = 9
        Me.txtXMLPath.Text = "c:\tv2.xml"
        '
        'statusBar
        '
        Me.statusBar.Location = New System.Drawing.Point(0, 279)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Size = New System.Drawing.Size(485, 22)
        Me.statusBar.SizingGrip = False
        Me.statusBar.TabIndex = 10
        '
        'lstPaths
        '
        Me.lstPaths.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
        Me.lstPaths.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSource})
        Me.lstPaths.FullRowSelect = True
        Me.lstPaths.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstPaths.HideSelection = False
        Me.lstPaths.Location = New System.Drawing.Point(11, 20)
        Me.lstPaths.MultiSelect = False
        Me.lstPaths.Name = "lstPaths"
        Me.lstPaths.Size = New System.Drawing.Size(361, 81)
        Me.lstPaths.TabIndex = 11
        Me.lstPaths.View = System.Windows.Forms.View.Details
        '
        'colSource
        '
        Me.colSource.Text = "Source Folder"
        Me.colSource.Width = 357
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemove.Location = New System.Drawing.Point(380, 56)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(92, 23)
        Me.btnRemove.TabIndex = 12
        Me.btnRemove.Text = "Remove"
        '
        'saveXMLFile
        '
        Me.saveXMLFile.DefaultExt = "xml"
        Me.saveXMLFile.FileName = "tv.xml"
        Me.saveXMLFile.Filter = "XML Files|*.xml"
        Me.saveXMLFile.Title = "Save XML file"
        '
        'btnStart
        '
        Me.btnStart.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStart.Location = New System.Drawing.Point(380, 253)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(92, 24)
        Me.btnStart.TabIndex = 13
        Me.btnStart.Text = "Start!"
        '
        'lblSaveTo
        '
        Me.lblSaveTo.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.lblSaveTo.Location = New System.Drawing.Point(11, 147)
        Me.lblSaveTo.Name = "lblSaveTo"
        Me.lblSaveTo.Size = New System.Drawing.Size(98, 17)
        Me.lblSaveTo.TabIndex = 14
        Me.lblSaveTo.Text = "Save to:"
        Me.lblSaveTo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtRename
        '
        Me.txtRename.Anchor = ((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtRename.Location = New System.Drawing.Point(113, 178)
        Me.txtRename.Name = "txtRename"
        Me.txtRename.Size = New System.Drawing.Size(259, 22)
        Me.txtRename.TabIndex = 15
        Me.txtRename.Text = "<seasonnum>x<epnum> - <eptitle>"
        '
        'chkRename
        '
        Me.chkRename.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.chkRename.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRename.Location = New System.Drawing.Point(28, 179)
        Me.chkRename.Name = "chkRename"
        Me.chkRename.Size = New System.Drawing.Size(80, 19)
        Me.chkRename.TabIndex = 16
        Me.chkRename.Text = "Rename:"
        Me.chkRename.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'mnuRename
        '
        Me.mnuRename.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSeasonxx, Me.mnuSeasonx, Me.mnuEpxx, Me.mnuEpx, Me.mnuEpTitle, Me.mnuShowName})
        '
        'mnuSeasonxx
        '
        Me.mnuSeasonxx.Index = 0
        Me.mnuSeasonxx.Text = "<seasonxx> = Season number (##)"
        '
        'mnuSeasonx
        '
        Me.mnuSeasonx.Index = 1
        Me.mnuSeasonx.Text = "<seasonx> = Season number (#)"
        '
        'mnuEpxx
        '
        Me.mnuEpxx.Index = 2
        Me.mnuEpxx.Text = "<epnumxx> = Episode number (##)"
        '
        'mnuEpx
        '
        Me.mnuEpx.Index = 3
        Me.mnuEpx.Text = "<epnumx> = Episode number (#)"
        '
        'mnuEpTitle
        '
        Me.mnuEpTitle.Index = 4
        Me.mnuEpTitle.Text = "<eptitle> = Episode title"
        '
        'mnuShowName
        '
        Me.mnuShowName.Index = 5
        Me.mnuShowName.Text = "<show> = Show name"
        '
        'chkEpisodeCoverart
        '
        Me.chkEpisodeCoverart.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.chkEpisodeCoverart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEpisodeCoverart.Location = New System.Drawing.Point(113, 230)
        Me.chkEpisodeCoverart.Name = "chkEpisodeCoverart"
        Me.chkEpisodeCoverart.Size = New System.Drawing.Size(332, 19)
        Me.chkEpisodeCoverart.TabIndex = 17
        Me.chkEpisodeCoverart.Text = "Use built-in episode coverart? (from images folder)"
        '
        'chkRescan
        '
        Me.chkRescan.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.chkRescan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRescan.Location = New System.Drawing.Point(113, 251)
        Me.chkRescan.Name = "chkRescan"
        Me.chkRescan.Size = New System.Drawing.Size(255, 19)
        Me.chkRescan.TabIndex = 18
        Me.chkRescan.Text = "Full Re-scan?"
        '
        'lblVersion
        '
        Me.lblVersion.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblVersion.Location = New System.Drawing.Point(381, 1)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(100, 13)
        Me.lblVersion.TabIndex = 19
        Me.lblVersion.Text = "v0.6"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkCapitalise
        '
        Me.chkCapitalise.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.chkCapitalise.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCapitalise.Location = New System.Drawing.Point(113, 208)
        Me.chkCapitalise.Name = "chkCapitalise"
        Me.chkCapitalise.Size = New System.Drawing.Size(332, 19)
        Me.chkCapitalise.TabIndex = 20
        Me.chkCapitalise.Text = "Capitalise when renaming?"
        '
        'mainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(485, 301)
        Me.Controls.Add(Me.chkCapitalise)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.chkRescan)
        Me.Controls.Add(Me.chkEpisodeCoverart)
        Me.Controls.Add(Me.chkRename)
        Me.Controls.Add(Me.txtRename)
        Me.Controls.Add(Me.lblSaveTo)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.lstPaths)
        Me.Controls.Add(Me.statusBar)
        Me.Controls.Add(Me.txtXMLPath)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblExtensions)
        Me.Controls.Add(Me.txtExtensions)
        Me.Controls.Add(Me.btnBrowseSource)
        Me.Controls.Add(Me.btnStart)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(493, 329)
        Me.Name = "mainForm"
        Me.Text = "TVMan"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
