Namespace RAPIER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmRemoteAuth
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents LblRemoteSystemName As System.Windows.Forms.Label
    Friend WithEvents TbRemoteSystemName As System.Windows.Forms.TextBox
    Friend WithEvents LblRemoteUserName As System.Windows.Forms.Label
    Friend WithEvents TbRemoteUserName As System.Windows.Forms.TextBox
    Friend WithEvents TbRemotePassword As System.Windows.Forms.TextBox
    Friend WithEvents LblRemotePassword As System.Windows.Forms.Label
    Friend WithEvents CbRemoteRunInteractive As System.Windows.Forms.CheckBox
    Friend WithEvents CbRemoteResultsRetain As System.Windows.Forms.CheckBox
    Friend WithEvents TbRemoteResultsPath As System.Windows.Forms.TextBox
    Friend WithEvents LblRemoteResultsPath As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblRemoteSystemName = New System.Windows.Forms.Label
        Me.TbRemoteSystemName = New System.Windows.Forms.TextBox
        Me.LblRemoteUserName = New System.Windows.Forms.Label
        Me.TbRemoteUserName = New System.Windows.Forms.TextBox
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.CbRemoteRunInteractive = New System.Windows.Forms.CheckBox
        Me.TbRemotePassword = New System.Windows.Forms.TextBox
        Me.LblRemotePassword = New System.Windows.Forms.Label
        Me.CbRemoteResultsRetain = New System.Windows.Forms.CheckBox
        Me.TbRemoteResultsPath = New System.Windows.Forms.TextBox
        Me.LblRemoteResultsPath = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LblRemoteSystemName
        '
        Me.LblRemoteSystemName.Location = New System.Drawing.Point(44, 20)
        Me.LblRemoteSystemName.Name = "LblRemoteSystemName"
        Me.LblRemoteSystemName.Size = New System.Drawing.Size(124, 13)
        Me.LblRemoteSystemName.TabIndex = 50
        Me.LblRemoteSystemName.Text = "Remote System Name:"
        '
        'TbRemoteSystemName
        '
        Me.TbRemoteSystemName.Location = New System.Drawing.Point(172, 16)
        Me.TbRemoteSystemName.Name = "TbRemoteSystemName"
        Me.TbRemoteSystemName.Size = New System.Drawing.Size(160, 20)
        Me.TbRemoteSystemName.TabIndex = 1
        Me.TbRemoteSystemName.Text = ""
        '
        'LblRemoteUserName
        '
        Me.LblRemoteUserName.Location = New System.Drawing.Point(56, 48)
        Me.LblRemoteUserName.Name = "LblRemoteUserName"
        Me.LblRemoteUserName.Size = New System.Drawing.Size(108, 13)
        Me.LblRemoteUserName.TabIndex = 51
        Me.LblRemoteUserName.Text = "Remote User Name:"
        '
        'TbRemoteUserName
        '
        Me.TbRemoteUserName.Location = New System.Drawing.Point(172, 44)
        Me.TbRemoteUserName.Name = "TbRemoteUserName"
        Me.TbRemoteUserName.Size = New System.Drawing.Size(160, 20)
        Me.TbRemoteUserName.TabIndex = 2
        Me.TbRemoteUserName.Text = ""
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(205, 168)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 8
        Me.Cancel_Button.Text = "Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(121, 168)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 7
        Me.OK_Button.Text = "OK"
        '
        'CbRemoteRunInteractive
        '
        Me.CbRemoteRunInteractive.Location = New System.Drawing.Point(120, 104)
        Me.CbRemoteRunInteractive.Name = "CbRemoteRunInteractive"
        Me.CbRemoteRunInteractive.Size = New System.Drawing.Size(180, 24)
        Me.CbRemoteRunInteractive.TabIndex = 4
        Me.CbRemoteRunInteractive.Text = "Display GUI on remote system"
        '
        'TbRemotePassword
        '
        Me.TbRemotePassword.Location = New System.Drawing.Point(172, 72)
        Me.TbRemotePassword.Name = "TbRemotePassword"
        Me.TbRemotePassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TbRemotePassword.Size = New System.Drawing.Size(160, 20)
        Me.TbRemotePassword.TabIndex = 3
        Me.TbRemotePassword.Text = ""
        '
        'LblRemotePassword
        '
        Me.LblRemotePassword.Location = New System.Drawing.Point(64, 76)
        Me.LblRemotePassword.Name = "LblRemotePassword"
        Me.LblRemotePassword.Size = New System.Drawing.Size(100, 13)
        Me.LblRemotePassword.TabIndex = 52
        Me.LblRemotePassword.Text = "Remote Password:"
        '
        'CbRemoteResultsRetain
        '
        Me.CbRemoteResultsRetain.Location = New System.Drawing.Point(12, 136)
        Me.CbRemoteResultsRetain.Name = "CbRemoteResultsRetain"
        Me.CbRemoteResultsRetain.Size = New System.Drawing.Size(100, 24)
        Me.CbRemoteResultsRetain.TabIndex = 5
        Me.CbRemoteResultsRetain.Text = "Retain Results"
        '
        'TbRemoteResultsPath
        '
        Me.TbRemoteResultsPath.Location = New System.Drawing.Point(192, 136)
        Me.TbRemoteResultsPath.Name = "TbRemoteResultsPath"
        Me.TbRemoteResultsPath.Size = New System.Drawing.Size(160, 20)
        Me.TbRemoteResultsPath.TabIndex = 6
        Me.TbRemoteResultsPath.Text = ""
        '
        'LblRemoteResultsPath
        '
        Me.LblRemoteResultsPath.Location = New System.Drawing.Point(116, 140)
        Me.LblRemoteResultsPath.Name = "LblRemoteResultsPath"
        Me.LblRemoteResultsPath.Size = New System.Drawing.Size(76, 13)
        Me.LblRemoteResultsPath.TabIndex = 53
        Me.LblRemoteResultsPath.Text = "Remote Path:"
        '
        'FrmRemoteAuth
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(374, 204)
        Me.Controls.Add(Me.LblRemoteResultsPath)
        Me.Controls.Add(Me.TbRemoteResultsPath)
        Me.Controls.Add(Me.CbRemoteResultsRetain)
        Me.Controls.Add(Me.TbRemotePassword)
        Me.Controls.Add(Me.LblRemotePassword)
        Me.Controls.Add(Me.CbRemoteRunInteractive)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.TbRemoteUserName)
        Me.Controls.Add(Me.TbRemoteSystemName)
        Me.Controls.Add(Me.LblRemoteUserName)
        Me.Controls.Add(Me.LblRemoteSystemName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRemoteAuth"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Remote Options"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
