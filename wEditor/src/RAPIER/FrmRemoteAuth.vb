' A dialog for editing remote-connection settings that live in shared variables outside the form.
' Load copies those values into the controls. OK writes back only the values that differ from the
' stored ones, logs each change, and then hides the form rather than closing it. Cancel sets a
' flag and leaves the stored settings as they were. The retain checkbox controls whether the
' results path box is enabled, both on load and whenever the box is toggled.
Namespace RAPIER
Public Class FrmRemoteAuth

    Private Sub FrmRemoteAuth_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'fills in default values
        TbRemoteSystemName.Text = StrRemoteSystemName
        ' When no remote user name has been stored yet, the process owner is offered as the
        ' default.
        If StrRemoteUserName = "" Then
            TbRemoteUserName.Text = StrProcessOwner
        Else
            TbRemoteUserName.Text = StrRemoteUserName
        End If
        TbRemotePassword.Text = StrRemotePassword
        CbRemoteRunInteractive.Checked = BolRemoteRunInteractive
        CbRemoteResultsRetain.Checked = BolRemoteResultsRetain
        TbRemoteResultsPath.Text = StrRemoteResultsPath
        'disables the remote path text box or not
        If (CbRemoteResultsRetain.Checked = True) Then
            TbRemoteResultsPath.Enabled = True
        Else
            TbRemoteResultsPath.Enabled = False
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'sets and logs settings
        If StrRemoteSystemName <> TbRemoteSystemName.Text Then
            StrRemoteSystemName = TbRemoteSystemName.Text
            WriteLineToLogFile("Remote System Name: " & StrRemoteSystemName)
        End If
        If StrRemoteUserName <> TbRemoteUserName.Text Then
            StrRemoteUserName = TbRemoteUserName.Text
            WriteLineToLogFile("Remote User Name: " & StrRemoteUserName)
        End If
        If StrRemotePassword <> TbRemotePassword.Text Then
            StrRemotePassword = TbRemotePassword.Text
            ' Only the password's character count goes to the log, never its text.
            WriteLineToLogFile("Remote Password contained " & CharacterCount(StrRemotePassword) & " characters.")
        End If
        If BolRemoteRunInteractive <> CbRemoteRunInteractive.Checked Then
            BolRemoteRunInteractive = CbRemoteRunInteractive.Checked
            WriteLineToLogFile("Display Remote GUI: " & BolRemoteRunInteractive)
        End If
        ' Retain is stored before the path check below, so the newly chosen checkbox state decides
        ' whether the path is saved.
        If BolRemoteResultsRetain <> CbRemoteResultsRetain.Checked Then
            BolRemoteResultsRetain = CbRemoteResultsRetain.Checked
            WriteLineToLogFile("Retain Remote Results: " & BolRemoteResultsRetain)
        End If
        ' When retain is off, the stored path is kept. For example, an old path stays even if the
        ' disabled box shows different text.
        If ((StrRemoteResultsPath <> TbRemoteResultsPath.Text) And BolRemoteResultsRetain) Then
            StrRemoteResultsPath = TbRemoteResultsPath.Text
            WriteLineToLogFile("Remote Results Path:" & StrRemoteResultsPath)
        End If
        Me.Hide()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        'does not log settings
        BolRemoteAuthCanceled = True
    End Sub

    ''' <summary>
    ''' This repeats the Load logic so the path box keeps following the checkbox while the dialog is
    ''' open.
    ''' </summary>
    Private Sub CbRemoteResultsRetain_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbRemoteResultsRetain.CheckedChanged
        'enables remote path text box
        If (CbRemoteResultsRetain.Checked = True) Then
            TbRemoteResultsPath.Enabled = True
        Else
            TbRemoteResultsPath.Enabled = False
        End If
    End Sub
End Class
End Namespace
