Namespace RAPIER
Public Class FrmSplashScreen
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


    Private Sub FrmSplashScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fills the version label with the application's product version as soon as the splash
        ' form loads.
        LblRAPIERVersion.Text = String.Format("Version {0}", Application.ProductVersion)
    End Sub

#End Region

End Class
End Namespace
