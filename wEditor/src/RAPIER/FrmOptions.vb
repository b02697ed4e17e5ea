' Edits run settings held in shared variables declared outside this class: module and results
' directories, zip and upload flags, upload URL, zip filename, integrity check and process
' priority. Load copies those values into the controls. The browse buttons and the zip checkbox
' handler change only the controls. OK writes back each value that differs, logs each change and
' hides the form. Within OK, the results-directory step must run before the zip filename check at
' the end, because it can rebuild StrRAPIERZipFile.
Namespace RAPIER
Public Class FrmOptions

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub BtnModuleDirectorySelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnModuleDirectorySelect.Click
        Dim FbdModuleDirectory As New System.Windows.Forms.FolderBrowserDialog

        ' The dialog opens at the current module directory; a cancelled dialog or an empty
        ' selection leaves the text box as it was.
        FbdModuleDirectory.SelectedPath = StrModuleDirectory
        FbdModuleDirectory.Description = "Select Module Directory"

        If FbdModuleDirectory.ShowDialog = Windows.Forms.DialogResult.OK Then
            If FbdModuleDirectory.SelectedPath <> "" Then
                TbModuleDirectory.Text = FbdModuleDirectory.SelectedPath
            End If
        End If

    End Sub

    Private Sub FrmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TbModuleDirectory.Text = StrModuleDirectory
        TbResultsDirectory.Text = StrResultsDirectory
        CbAutoZipResults.Checked = BolZIPResults
        ' Upload controls are usable only when online and zipping are both on; otherwise the
        ' upload box is disabled and forced unchecked.
        If BolOnline And BolZIPResults Then
            CbAutoUploadResults.Enabled = True
            CbAutoUploadResults.Checked = BolUploadResults
            TbUploadURL.Enabled = True
        Else
            CbAutoUploadResults.Enabled = False
            CbAutoUploadResults.Checked = False
            TbUploadURL.Enabled = False
        End If
        If BolZIPResults Then
            TbZipFilename.Enabled = True
        Else
            TbZipFilename.Enabled = False
        End If
        TbUploadURL.Text = StrUploadURL
        TbZipFilename.Text = StrRAPIERZipFile
        CbForensicIntegrityCheck.Checked = BolForensicIntegrityCheck

        cbProcessPriority.Items.Add("RealTime")
        cbProcessPriority.Items.Add("High")
        cbProcessPriority.Items.Add("AboveNormal")
        cbProcessPriority.Items.Add("Normal")
        cbProcessPriority.Items.Add("BelowNormal")
        cbProcessPriority.Items.Add("Idle")
        ' The stored priority is assigned after the list is filled, so it shows as the current
        ' choice.
        cbProcessPriority.Text = StrProcessPriority

    End Sub

    Private Sub BtnSelectResultsDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectResultsDirectory.Click
        Dim FbdResultsDirectory As New System.Windows.Forms.FolderBrowserDialog

        ' Unlike the module browser, this dialog starts at StrRAPIERDirectory, not at the current
        ' results directory.
        FbdResultsDirectory.SelectedPath = StrRAPIERDirectory
        FbdResultsDirectory.Description = "Select Results Directory"

        If FbdResultsDirectory.ShowDialog = Windows.Forms.DialogResult.OK Then
            If FbdResultsDirectory.SelectedPath <> "" Then
                TbResultsDirectory.Text = FbdResultsDirectory.SelectedPath
            End If
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A new results directory rebuilds the log directory, zip path and log file beneath it.
        ' For example, results "D:\Out" with launch key "PC1\run" gives log directory
        ' "D:\Out\PC1\run" and zip "D:\Out\PC1-run.zip", because backslashes become dashes in the
        ' zip name.
        If StrResultsDirectory <> TbResultsDirectory.Text Then
            StrResultsDirectory = TbResultsDirectory.Text
            StrLogDirectory = StrResultsDirectory + "\" + StrMachineNameDateTimeAtLaunch
            ' This is captured before the zip path is rebuilt. An unedited box follows the new
            ' default, while a name the user typed is kept and applied by the zip check at the
            ' end.
            Dim BolZipFilenameUnedited As Boolean = (TbZipFilename.Text = StrRAPIERZipFile)
            StrRAPIERZipFile = StrResultsDirectory + "\" _
            + Replace(StrMachineNameDateTimeAtLaunch, "\", "-") + ".zip"
            If BolZipFilenameUnedited Then TbZipFilename.Text = StrRAPIERZipFile
            StrRAPIERLogFile = StrLogDirectory + "\" + "RAPIER.log"
            WriteLineToLogFile("Changed RAPIER Results directory to " + StrLogDirectory)
            ' The new log directory is created only when it is missing.
            If Not DirectoryExists(StrLogDirectory) Then
                DirectoryCreate(StrLogDirectory)
            End If
        End If
        If StrModuleDirectory <> TbModuleDirectory.Text Then
            StrModuleDirectory = TbModuleDirectory.Text
            WriteLineToLogFile("Changed RAPIER Module directory to " + StrModuleDirectory)
            ' The main form's module list is emptied before re-importing, so entries from the old
            ' directory do not remain beside the new ones.
            FrmMainAccess.LVModules.Items.Clear()
            FrmMainAccess.ImportModules()
        End If
        If StrProcessPriority <> cbProcessPriority.Text Then
            StrProcessPriority = cbProcessPriority.Text
            WriteLineToLogFile("Changed RAPIER Module Priority to " + StrProcessPriority)
        End If
        ' When offline or not zipping, Load forces this box unchecked, so OK turns upload off.
        If BolUploadResults <> CbAutoUploadResults.Checked Then
            BolUploadResults = CbAutoUploadResults.Checked
            WriteLineToLogFile("Auto Upload Results Changed to " + CStr(BolUploadResults))
        End If
        If BolZIPResults <> CbAutoZipResults.Checked Then
            BolZIPResults = CbAutoZipResults.Checked
            WriteLineToLogFile("Auto ZIP Results Changed to " + CStr(BolZIPResults))
        End If
        If BolForensicIntegrityCheck <> CbForensicIntegrityCheck.Checked Then
            BolForensicIntegrityCheck = CbForensicIntegrityCheck.Checked
            WriteLineToLogFile("Forensic Integrity Check Changed to " + CStr(BolForensicIntegrityCheck))
        End If
        If StrUploadURL <> TbUploadURL.Text Then
            StrUploadURL = TbUploadURL.Text
            WriteLineToLogFile("Upload URL Changed to " + StrUploadURL)
        End If
        ' This compares against the possibly rebuilt path, so an untouched default is not logged
        ' as a user change.
        If StrRAPIERZipFile <> TbZipFilename.Text Then
            StrRAPIERZipFile = TbZipFilename.Text
            WriteLineToLogFile("ZIP Filename Changed to " + StrRAPIERZipFile)
        End If
        ' The form is hidden rather than closed, so the same instance keeps its controls for the
        ' next time it is shown.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Repeats Load's enable rules live. Re-checking zip restores the upload box to the saved
    ''' BolUploadResults, not to its last on-screen state.
    ''' </summary>
    Private Sub CbAutoZipResults_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbAutoZipResults.CheckedChanged
        If CbAutoZipResults.Checked Then
            If BolOnline Then
                CbAutoUploadResults.Enabled = True
                CbAutoUploadResults.Checked = BolUploadResults
                TbUploadURL.Enabled = True
            End If
            TbZipFilename.Enabled = True
        Else
            CbAutoUploadResults.Enabled = False
            CbAutoUploadResults.Checked = False
            TbZipFilename.Enabled = False
            TbUploadURL.Enabled = False
        End If

    End Sub

End Class
End Namespace
