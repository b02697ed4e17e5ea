Namespace RAPIER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUploadResults
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TbResultsZIPFile As System.Windows.Forms.TextBox
    Friend WithEvents BtnResultsZIPFileSelect As System.Windows.Forms.Button
    Friend WithEvents LblResultsZIPFile As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.TbResultsZIPFile = New System.Windows.Forms.TextBox
        Me.BtnResultsZIPFileSelect = New System.Windows.Forms.Button
        Me.LblResultsZIPFile = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(147, 59)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 12
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(239, 59)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 11
        Me.Cancel_Button.Text = "Cancel"
        '
        'TbResultsZIPFile
        '
        Me.TbResultsZIPFile.Location = New System.Drawing.Point(108, 24)
        Me.TbResultsZIPFile.Name = "TbResultsZIPFile"
        Me.TbResultsZIPFile.Size = New System.Drawing.Size(252, 20)
        Me.TbResultsZIPFile.TabIndex = 9
        Me.TbResultsZIPFile.Text = ""
        '
        'BtnResultsZIPFileSelect
        '
        Me.BtnResultsZIPFileSelect.Location = New System.Drawing.Point(368, 20)
        Me.BtnResultsZIPFileSelect.Name = "BtnResultsZIPFileSelect"
        Me.BtnResultsZIPFileSelect.Size = New System.Drawing.Size(62, 23)
        Me.BtnResultsZIPFileSelect.TabIndex = 10
        Me.BtnResultsZIPFileSelect.Text = "Select"
        '
        'LblResultsZIPFile
        '
        Me.LblResultsZIPFile.Location = New System.Drawing.Point(16, 24)
        Me.LblResultsZIPFile.Name = "LblResultsZIPFile"
        Me.LblResultsZIPFile.Size = New System.Drawing.Size(88, 13)
        Me.LblResultsZIPFile.TabIndex = 8
        Me.LblResultsZIPFile.Text = "Results ZIP File:"
        '
        'FrmUploadResults
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(446, 100)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.TbResultsZIPFile)
        Me.Controls.Add(Me.BtnResultsZIPFileSelect)
        Me.Controls.Add(Me.LblResultsZIPFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmUploadResults"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Upload Results"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
