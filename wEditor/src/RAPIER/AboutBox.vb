Namespace RAPIER
''' <summary>Help > About: product, version and description, with an OK button.</summary>
Public Class AboutBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The four controls exist as soon as the form is constructed; the constructor places them with
    ''' fixed bounds, so moving or resizing one means changing its SetBounds numbers.
    ''' </summary>
    Friend WithEvents LblProduct As New System.Windows.Forms.Label
    Friend WithEvents LblVersion As New System.Windows.Forms.Label
    Friend WithEvents LblDescription As New System.Windows.Forms.Label
    Friend WithEvents OK_Button As New System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()

        ' The dialog is fixed-size, has no minimize or maximize box and stays out of the taskbar;
        ' it opens centred on the form that shows it.
        Me.Text = "About RAPIER"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(360, 150)

        LblProduct.SetBounds(16, 16, 328, 20)
        LblVersion.SetBounds(16, 40, 328, 20)
        LblDescription.SetBounds(16, 64, 328, 36)
        OK_Button.SetBounds(272, 112, 72, 24)
        OK_Button.Text = "OK"
        OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Controls.AddRange(New System.Windows.Forms.Control() {LblProduct, LblVersion, LblDescription, OK_Button})
        ' Enter and Esc both press OK, whose DialogResult closes a dialog opened with ShowDialog
        ' and returns OK.
        Me.AcceptButton = OK_Button
        Me.CancelButton = OK_Button
    End Sub

    Private Sub AboutBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The text is filled on Load rather than in the constructor. When the assembly carries no
        ' AssemblyDescriptionAttribute the array is empty and the description label keeps its
        ' empty text.
        Dim AttrDescription() As Object = GetType(AboutBox).Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyDescriptionAttribute), False)

        ' Application takes the product name and version from the attributes of the program's
        ' entry assembly.
        LblProduct.Text = Application.ProductName
        LblVersion.Text = String.Format("Version {0}", Application.ProductVersion)
        If AttrDescription.Length > 0 Then
            LblDescription.Text = CType(AttrDescription(0), System.Reflection.AssemblyDescriptionAttribute).Description
        End If
    End Sub

End Class
End Namespace
