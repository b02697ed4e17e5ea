Namespace RAPIER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents BtnSelectFastScan As System.Windows.Forms.Button
    Friend WithEvents BtnSelectSlowScan As System.Windows.Forms.Button
    Friend WithEvents BtnRun As System.Windows.Forms.Button
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MainMenu
    Friend WithEvents RunToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SelectFastScanToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SelectSlowScanToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents SelectAllScanToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ContentsToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.StatusBar
    Friend WithEvents LblConnectionToServer As System.Windows.Forms.Label
    Friend WithEvents LblConnectionStatus As System.Windows.Forms.Label
    Friend WithEvents ClearSelectionsToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents UploadResultsToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents OpenResultsDirectoryToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents UpdateVersionToolStripMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents LVModules As System.Windows.Forms.ListView
    Friend WithEvents ILListViewConfigIcons As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LblRAPIERRunDescription As System.Windows.Forms.Label
    Friend WithEvents TbRAPIERRunDescription As System.Windows.Forms.TextBox
    Friend WithEvents CbRemote As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmMain))
        Me.MenuStrip1 = New System.Windows.Forms.MainMenu
        Me.FileToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.RunToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.OpenResultsDirectoryToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.UploadResultsToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.ClearSelectionsToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.SelectFastScanToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.SelectSlowScanToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.SelectAllScanToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.UpdateVersionToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.MenuItem
        Me.BtnSelectFastScan = New System.Windows.Forms.Button
        Me.BtnSelectSlowScan = New System.Windows.Forms.Button
        Me.BtnRun = New System.Windows.Forms.Button
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.StatusBar
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.LblConnectionToServer = New System.Windows.Forms.Label
        Me.LblConnectionStatus = New System.Windows.Forms.Label
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.LVModules = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ILListViewConfigIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.LblRAPIERRunDescription = New System.Windows.Forms.Label
        Me.TbRAPIERRunDescription = New System.Windows.Forms.TextBox
        Me.CbRemote = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.Index = 0
        Me.FileToolStripMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.RunToolStripMenuItem, Me.MenuItem1, Me.OpenResultsDirectoryToolStripMenuItem, Me.UploadResultsToolStripMenuItem, Me.MenuItem4, Me.ClearSelectionsToolStripMenuItem, Me.SelectFastScanToolStripMenuItem, Me.SelectSlowScanToolStripMenuItem, Me.SelectAllScanToolStripMenuItem, Me.MenuItem2, Me.OptionsToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Text = "File"
        '
        'RunToolStripMenuItem
        '
        Me.RunToolStripMenuItem.Index = 0
        Me.RunToolStripMenuItem.Text = "Run"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'OpenResultsDirectoryToolStripMenuItem
        '
        Me.OpenResultsDirectoryToolStripMenuItem.Index = 2
        Me.OpenResultsDirectoryToolStripMenuItem.Text = "Open Results Directory"
        '
        'UploadResultsToolStripMenuItem
        '
        Me.UploadResultsToolStripMenuItem.Index = 3
        Me.UploadResultsToolStripMenuItem.Text = "Upload Results"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.Text = "-"
        '
        'ClearSelectionsToolStripMenuItem
        '
        Me.ClearSelectionsToolStripMenuItem.Index = 5
        Me.ClearSelectionsToolStripMenuItem.Text = "Clear Selections"
        '
        'SelectFastScanToolStripMenuItem
        '
        Me.SelectFastScanToolStripMenuItem.Index = 6
        Me.SelectFastScanToolStripMenuItem.Text = "Select Fast Scan"
        '
        'SelectSlowScanToolStripMenuItem
        '
        Me.SelectSlowScanToolStripMenuItem.Index = 7
        Me.SelectSlowScanToolStripMenuItem.Text = "Select Slow Scan"
        '
        'SelectAllScanToolStripMenuItem
        '
        Me.SelectAllScanToolStripMenuItem.Index = 8
        Me.SelectAllScanToolStripMenuItem.Text = "Select All Scan"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 9
        Me.MenuItem2.Text = "-"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Index = 10
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Index = 11
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Index = 1
        Me.HelpToolStripMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ContentsToolStripMenuItem, Me.UpdateVersionToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Index = 0
        Me.ContentsToolStripMenuItem.Text = "Contents"
        '
        'UpdateVersionToolStripMenuItem
        '
        Me.UpdateVersionToolStripMenuItem.Index = 1
        Me.UpdateVersionToolStripMenuItem.Text = "Update Version"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Index = 2
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'BtnSelectFastScan
        '
        Me.BtnSelectFastScan.Location = New System.Drawing.Point(24, 344)
        Me.BtnSelectFastScan.Name = "BtnSelectFastScan"
        Me.BtnSelectFastScan.Size = New System.Drawing.Size(101, 23)
        Me.BtnSelectFastScan.TabIndex = 3
        Me.BtnSelectFastScan.Text = "Select Fast Scan"
        '
        'BtnSelectSlowScan
        '
        Me.BtnSelectSlowScan.Location = New System.Drawing.Point(24, 368)
        Me.BtnSelectSlowScan.Name = "BtnSelectSlowScan"
        Me.BtnSelectSlowScan.Size = New System.Drawing.Size(101, 23)
        Me.BtnSelectSlowScan.TabIndex = 4
        Me.BtnSelectSlowScan.Text = "Select Slow Scan"
        '
        'BtnRun
        '
        Me.BtnRun.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnRun.Location = New System.Drawing.Point(200, 352)
        Me.BtnRun.Name = "BtnRun"
        Me.BtnRun.Size = New System.Drawing.Size(157, 31)
        Me.BtnRun.TabIndex = 5
        Me.BtnRun.Text = "Run RAPIER"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Location = New System.Drawing.Point(0, 395)
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(594, 16)
        Me.ToolStripStatusLabel1.SizingGrip = False
        Me.ToolStripStatusLabel1.TabIndex = 53
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Location = New System.Drawing.Point(288, 392)
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(304, 16)
        Me.ToolStripProgressBar1.Step = 1
        Me.ToolStripProgressBar1.TabIndex = 54
        '
        'LblConnectionToServer
        '
        Me.LblConnectionToServer.Location = New System.Drawing.Point(472, 344)
        Me.LblConnectionToServer.Name = "LblConnectionToServer"
        Me.LblConnectionToServer.Size = New System.Drawing.Size(112, 16)
        Me.LblConnectionToServer.TabIndex = 51
        Me.LblConnectionToServer.Text = "Connection to server"
        Me.LblConnectionToServer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblConnectionStatus
        '
        Me.LblConnectionStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblConnectionStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblConnectionStatus.Location = New System.Drawing.Point(472, 360)
        Me.LblConnectionStatus.Name = "LblConnectionStatus"
        Me.LblConnectionStatus.Size = New System.Drawing.Size(112, 16)
        Me.LblConnectionStatus.TabIndex = 52
        Me.LblConnectionStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnCancel
        '
        Me.BtnCancel.Enabled = False
        Me.BtnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCancel.Location = New System.Drawing.Point(208, 352)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(157, 31)
        Me.BtnCancel.TabIndex = 7
        Me.BtnCancel.Text = "Cancel RAPIER"
        Me.BtnCancel.Visible = False
        '
        'LVModules
        '
        Me.LVModules.CheckBoxes = True
        Me.LVModules.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.LVModules.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVModules.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LVModules.LargeImageList = Me.ILListViewConfigIcons
        Me.LVModules.Location = New System.Drawing.Point(16, 56)
        Me.LVModules.MultiSelect = False
        Me.LVModules.Name = "LVModules"
        Me.LVModules.Size = New System.Drawing.Size(568, 280)
        Me.LVModules.SmallImageList = Me.ILListViewConfigIcons
        Me.LVModules.TabIndex = 2
        Me.LVModules.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 544
        '
        'ILListViewConfigIcons
        '
        Me.ILListViewConfigIcons.ImageSize = New System.Drawing.Size(16, 16)
        Me.ILListViewConfigIcons.ImageStream = CType(resources.GetObject("ILListViewConfigIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ILListViewConfigIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(200, 48)
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        '
        'LblRAPIERRunDescription
        '
        Me.LblRAPIERRunDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblRAPIERRunDescription.Location = New System.Drawing.Point(256, 8)
        Me.LblRAPIERRunDescription.Name = "LblRAPIERRunDescription"
        Me.LblRAPIERRunDescription.Size = New System.Drawing.Size(88, 32)
        Me.LblRAPIERRunDescription.TabIndex = 50
        Me.LblRAPIERRunDescription.Text = "Description of RAPIER Run:"
        '
        'TbRAPIERRunDescription
        '
        Me.TbRAPIERRunDescription.Location = New System.Drawing.Point(344, 8)
        Me.TbRAPIERRunDescription.Multiline = True
        Me.TbRAPIERRunDescription.Name = "TbRAPIERRunDescription"
        Me.TbRAPIERRunDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TbRAPIERRunDescription.Size = New System.Drawing.Size(240, 40)
        Me.TbRAPIERRunDescription.TabIndex = 1
        Me.TbRAPIERRunDescription.Text = "Enter Description"
        '
        'CbRemote
        '
        Me.CbRemote.Location = New System.Drawing.Point(384, 352)
        Me.CbRemote.Name = "CbRemote"
        Me.CbRemote.Size = New System.Drawing.Size(64, 24)
        Me.CbRemote.TabIndex = 6
        Me.CbRemote.Text = "Remote"
        '
        'FrmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(594, 411)
        Me.Controls.Add(Me.CbRemote)
        Me.Controls.Add(Me.TbRAPIERRunDescription)
        Me.Controls.Add(Me.LblRAPIERRunDescription)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LVModules)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.LblConnectionStatus)
        Me.Controls.Add(Me.LblConnectionToServer)
        Me.Controls.Add(Me.ToolStripProgressBar1)
        Me.Controls.Add(Me.BtnRun)
        Me.Controls.Add(Me.BtnSelectSlowScan)
        Me.Controls.Add(Me.BtnSelectFastScan)
        Me.Controls.Add(Me.ToolStripStatusLabel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Menu = Me.MenuStrip1
        Me.Name = "FrmMain"
        Me.Text = "RAPIER"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
