Namespace RAPIER
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSplashScreen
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
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents LblSplashStatus As System.Windows.Forms.Label
    Public WithEvents LblRAPIERVersion As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmSplashScreen))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.LblSplashStatus = New System.Windows.Forms.Label
        Me.LblRAPIERVersion = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(432, 96)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'LblSplashStatus
        '
        Me.LblSplashStatus.Location = New System.Drawing.Point(0, 120)
        Me.LblSplashStatus.Name = "LblSplashStatus"
        Me.LblSplashStatus.Size = New System.Drawing.Size(432, 23)
        Me.LblSplashStatus.TabIndex = 2
        Me.LblSplashStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblRAPIERVersion
        '
        Me.LblRAPIERVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblRAPIERVersion.Location = New System.Drawing.Point(0, 96)
        Me.LblRAPIERVersion.Name = "LblRAPIERVersion"
        Me.LblRAPIERVersion.Size = New System.Drawing.Size(432, 23)
        Me.LblRAPIERVersion.TabIndex = 3
        Me.LblRAPIERVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmSplashScreen
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(432, 144)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblRAPIERVersion)
        Me.Controls.Add(Me.LblSplashStatus)
        Me.Controls.Add(Me.PictureBox1)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSplashScreen"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FrmSplashScreen"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
