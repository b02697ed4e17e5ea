Namespace RAPIER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOptions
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents LblResultsDirectory As System.Windows.Forms.Label
    Friend WithEvents TbResultsDirectory As System.Windows.Forms.TextBox
    Friend WithEvents BtnSelectResultsDirectory As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents LblModuleDirectory As System.Windows.Forms.Label
    Friend WithEvents TbModuleDirectory As System.Windows.Forms.TextBox
    Friend WithEvents BtnModuleDirectorySelect As System.Windows.Forms.Button
    Friend WithEvents CbAutoUploadResults As System.Windows.Forms.CheckBox
    Friend WithEvents CbAutoZipResults As System.Windows.Forms.CheckBox
    Friend WithEvents cbProcessPriority As System.Windows.Forms.ComboBox
    Friend WithEvents lblProcessPriority As System.Windows.Forms.Label
    Friend WithEvents CbForensicIntegrityCheck As System.Windows.Forms.CheckBox
    Friend WithEvents TbZipFilename As System.Windows.Forms.TextBox
    Friend WithEvents LblZipFilename As System.Windows.Forms.Label
    Friend WithEvents LblUploadURL As System.Windows.Forms.Label
    Friend WithEvents TbUploadURL As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LblModuleDirectory = New System.Windows.Forms.Label
        Me.TbModuleDirectory = New System.Windows.Forms.TextBox
        Me.BtnModuleDirectorySelect = New System.Windows.Forms.Button
        Me.LblResultsDirectory = New System.Windows.Forms.Label
        Me.TbResultsDirectory = New System.Windows.Forms.TextBox
        Me.BtnSelectResultsDirectory = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.CbAutoUploadResults = New System.Windows.Forms.CheckBox
        Me.CbAutoZipResults = New System.Windows.Forms.CheckBox
        Me.cbProcessPriority = New System.Windows.Forms.ComboBox
        Me.lblProcessPriority = New System.Windows.Forms.Label
        Me.CbForensicIntegrityCheck = New System.Windows.Forms.CheckBox
        Me.TbZipFilename = New System.Windows.Forms.TextBox
        Me.LblZipFilename = New System.Windows.Forms.Label
        Me.TbUploadURL = New System.Windows.Forms.TextBox
        Me.LblUploadURL = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LblModuleDirectory
        '
        Me.LblModuleDirectory.Location = New System.Drawing.Point(12, 20)
        Me.LblModuleDirectory.Name = "LblModuleDirectory"
        Me.LblModuleDirectory.Size = New System.Drawing.Size(96, 13)
        Me.LblModuleDirectory.TabIndex = 50
        Me.LblModuleDirectory.Text = "Module Directory:"
        '
        'TbModuleDirectory
        '
        Me.TbModuleDirectory.Location = New System.Drawing.Point(108, 16)
        Me.TbModuleDirectory.Name = "TbModuleDirectory"
        Me.TbModuleDirectory.Size = New System.Drawing.Size(160, 20)
        Me.TbModuleDirectory.TabIndex = 1
        Me.TbModuleDirectory.Text = ""
        '
        'BtnModuleDirectorySelect
        '
        Me.BtnModuleDirectorySelect.Location = New System.Drawing.Point(274, 16)
        Me.BtnModuleDirectorySelect.Name = "BtnModuleDirectorySelect"
        Me.BtnModuleDirectorySelect.Size = New System.Drawing.Size(62, 23)
        Me.BtnModuleDirectorySelect.TabIndex = 2
        Me.BtnModuleDirectorySelect.Text = "Select"
        '
        'LblResultsDirectory
        '
        Me.LblResultsDirectory.Location = New System.Drawing.Point(11, 60)
        Me.LblResultsDirectory.Name = "LblResultsDirectory"
        Me.LblResultsDirectory.Size = New System.Drawing.Size(94, 13)
        Me.LblResultsDirectory.TabIndex = 51
        Me.LblResultsDirectory.Text = "Results Directory:"
        '
        'TbResultsDirectory
        '
        Me.TbResultsDirectory.Location = New System.Drawing.Point(104, 56)
        Me.TbResultsDirectory.Name = "TbResultsDirectory"
        Me.TbResultsDirectory.Size = New System.Drawing.Size(164, 20)
        Me.TbResultsDirectory.TabIndex = 3
        Me.TbResultsDirectory.Text = ""
        '
        'BtnSelectResultsDirectory
        '
        Me.BtnSelectResultsDirectory.Location = New System.Drawing.Point(274, 56)
        Me.BtnSelectResultsDirectory.Name = "BtnSelectResultsDirectory"
        Me.BtnSelectResultsDirectory.Size = New System.Drawing.Size(62, 23)
        Me.BtnSelectResultsDirectory.TabIndex = 4
        Me.BtnSelectResultsDirectory.Text = "Select"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(252, 256)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 12
        Me.Cancel_Button.Text = "Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(168, 256)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 11
        Me.OK_Button.Text = "OK"
        '
        'CbAutoUploadResults
        '
        Me.CbAutoUploadResults.Location = New System.Drawing.Point(184, 92)
        Me.CbAutoUploadResults.Name = "CbAutoUploadResults"
        Me.CbAutoUploadResults.Size = New System.Drawing.Size(132, 24)
        Me.CbAutoUploadResults.TabIndex = 6
        Me.CbAutoUploadResults.Text = "Auto-Upload Results"
        '
        'CbAutoZipResults
        '
        Me.CbAutoZipResults.Location = New System.Drawing.Point(28, 92)
        Me.CbAutoZipResults.Name = "CbAutoZipResults"
        Me.CbAutoZipResults.Size = New System.Drawing.Size(132, 24)
        Me.CbAutoZipResults.TabIndex = 5
        Me.CbAutoZipResults.Text = "Auto-Zip Results"
        '
        'cbProcessPriority
        '
        Me.cbProcessPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbProcessPriority.Location = New System.Drawing.Point(140, 192)
        Me.cbProcessPriority.Name = "cbProcessPriority"
        Me.cbProcessPriority.Size = New System.Drawing.Size(121, 21)
        Me.cbProcessPriority.TabIndex = 9
        '
        'lblProcessPriority
        '
        Me.lblProcessPriority.Location = New System.Drawing.Point(44, 196)
        Me.lblProcessPriority.Name = "lblProcessPriority"
        Me.lblProcessPriority.Size = New System.Drawing.Size(88, 13)
        Me.lblProcessPriority.TabIndex = 54
        Me.lblProcessPriority.Text = "Process Priority:"
        '
        'CbForensicIntegrityCheck
        '
        Me.CbForensicIntegrityCheck.Location = New System.Drawing.Point(100, 224)
        Me.CbForensicIntegrityCheck.Name = "CbForensicIntegrityCheck"
        Me.CbForensicIntegrityCheck.Size = New System.Drawing.Size(148, 24)
        Me.CbForensicIntegrityCheck.TabIndex = 10
        Me.CbForensicIntegrityCheck.Text = "Forensic Integrity Check"
        '
        'TbZipFilename
        '
        Me.TbZipFilename.Location = New System.Drawing.Point(104, 128)
        Me.TbZipFilename.Name = "TbZipFilename"
        Me.TbZipFilename.Size = New System.Drawing.Size(164, 20)
        Me.TbZipFilename.TabIndex = 7
        Me.TbZipFilename.Text = ""
        '
        'LblZipFilename
        '
        Me.LblZipFilename.Location = New System.Drawing.Point(28, 132)
        Me.LblZipFilename.Name = "LblZipFilename"
        Me.LblZipFilename.Size = New System.Drawing.Size(76, 13)
        Me.LblZipFilename.TabIndex = 52
        Me.LblZipFilename.Text = "Zip Filename:"
        '
        'TbUploadURL
        '
        Me.TbUploadURL.Location = New System.Drawing.Point(104, 160)
        Me.TbUploadURL.Name = "TbUploadURL"
        Me.TbUploadURL.Size = New System.Drawing.Size(164, 20)
        Me.TbUploadURL.TabIndex = 8
        Me.TbUploadURL.Text = ""
        '
        'LblUploadURL
        '
        Me.LblUploadURL.Location = New System.Drawing.Point(32, 164)
        Me.LblUploadURL.Name = "LblUploadURL"
        Me.LblUploadURL.Size = New System.Drawing.Size(72, 13)
        Me.LblUploadURL.TabIndex = 53
        Me.LblUploadURL.Text = "Upload URL:"
        '
        'FrmOptions
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(340, 292)
        Me.Controls.Add(Me.TbUploadURL)
        Me.Controls.Add(Me.LblUploadURL)
        Me.Controls.Add(Me.TbZipFilename)
        Me.Controls.Add(Me.LblZipFilename)
        Me.Controls.Add(Me.CbForensicIntegrityCheck)
        Me.Controls.Add(Me.lblProcessPriority)
        Me.Controls.Add(Me.cbProcessPriority)
        Me.Controls.Add(Me.CbAutoZipResults)
        Me.Controls.Add(Me.CbAutoUploadResults)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.BtnSelectResultsDirectory)
        Me.Controls.Add(Me.TbResultsDirectory)
        Me.Controls.Add(Me.TbModuleDirectory)
        Me.Controls.Add(Me.LblResultsDirectory)
        Me.Controls.Add(Me.BtnModuleDirectorySelect)
        Me.Controls.Add(Me.LblModuleDirectory)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
