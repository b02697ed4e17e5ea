Option Strict On
Option Explicit On
Namespace RAPIER
Public Class FrmUploadResults
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Opens a file picker on the Results folder under Main.StrRAPIERDirectory, with ZIP files as
    ''' the default filter. The chosen path is copied into the text box only if the user confirms
    ''' and the name is not empty.
    ''' </summary>
    Private Sub BtnResultsZIPFileSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnResultsZIPFileSelect.Click
        Dim objOpenFileDialog As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog

        With objOpenFileDialog
            .Filter = "ZIP files (*.zip)|*.zip|All files (*.*)|*.*"
            .FilterIndex = 1
            .RestoreDirectory = True
            .InitialDirectory = Main.StrRAPIERDirectory & "\Results"
            ' The wildcard pre-fills the file name box, so only ZIP names are listed at first.
            .FileName = "*.zip"
            .Title = "Select Results ZIP File to upload"
        End With

        If objOpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            If objOpenFileDialog.FileName <> "" Then
                TbResultsZIPFile.Text = objOpenFileDialog.FileName
            End If
        End If

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim strTestFileName As String
        Dim dtmTimeStarted, dtmTimeEnded As Date
        Dim lngTimeTakenSeconds As Long

        ' The path is lowercased so that the extension check ignores case. For example,
        ' "C:\R\OUT.ZIP" becomes "c:\r\out.zip", which passes. This lowercased path is also the
        ' one checked for existence and uploaded.
        strTestFileName = LCase(TbResultsZIPFile.Text)

        ' Three checks run in order: the extension, then whether the file exists, then the upload.
        ' Each failure logs a message and shows the same text in a message box.
        If Microsoft.VisualBasic.Right(strTestFileName, 4) = ".zip" Then
            If FileExists(strTestFileName) Then
                dtmTimeStarted = Now

                If UploadResultsZipFile(strTestFileName) Then
                    ' The email goes out only after a successful upload. The end time is taken
                    ' after it, so the reported duration includes the email step.
                    SendEmail("")
                    dtmTimeEnded = Now
                    lngTimeTakenSeconds = DateDiff(DateInterval.Second, dtmTimeStarted, dtmTimeEnded)
                    WriteLineToLogFile("Upload completed successfully in " & lngTimeTakenSeconds.ToString & " seconds")
                    MsgBox("Upload completed successfully in " & lngTimeTakenSeconds.ToString & " seconds", MsgBoxStyle.Information, "Upload Results ZIP file")
                    ' The form is hidden only on success. Every failure leaves it open so the user
                    ' can pick another file.
                    Me.Hide()
                Else
                    WriteLineToLogFile("Upload failed.  Please try again.")
                    MsgBox("Upload failed.  Please try again.", MsgBoxStyle.Critical, "Error attempting to upload Results ZIP file")
                End If
            Else
                WriteLineToLogFile("File specified (" & strTestFileName & ") does not exist.  Please reselect.")
                MsgBox("File specified (" & strTestFileName & ") does not exist.  Please reselect.", MsgBoxStyle.Critical, "Error attempting to upload Results ZIP file")
            End If
        Else
            WriteLineToLogFile("The file selected must be of ZIP format to upload.  Please reselect.")
            MsgBox("The file selected must be of ZIP format to upload.  Please reselect.", MsgBoxStyle.Critical, "Error attempting to upload Results ZIP file")
        End If
    End Sub

    Private Sub FrmUploadResults_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The default text is a folder, not a .zip file. Pressing OK without choosing a file fails
        ' the extension check.
        TbResultsZIPFile.Text = Main.StrRAPIERDirectory & "\Results"
    End Sub

#End Region

End Class
End Namespace
