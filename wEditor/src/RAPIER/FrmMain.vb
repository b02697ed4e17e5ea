Imports System.Threading
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Namespace RAPIER
Public Class FrmMain

    ''' <summary>
    ''' Time of the last splash status change, set when the form is created and refreshed by
    ''' UpdateSplashStatus, which uses it to keep each status message on screen for about a second.
    ''' </summary>
    Private DTSplashStatusUpdate As Date = Now

    ''' <summary>
    ''' Startup sequence: show the splash, start logging, load and preselect modules, then,
    ''' depending on BolOnlineCheck and StrAutoUpdateMode, test the server, compare local and remote
    ''' directory checksums, and possibly update or exit. Finally it shows the main form, runs
    ''' unattended for a remote or GUI-less run, or both.
    ''' </summary>
    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Setting a global version of FrmMain
        FrmMainAccess = Me

        Dim StrModule As String

        'Bring up the splash screen

        Dim myFrmSplashScreen As New FrmSplashScreen

        ' The splash is shown before any slow work, so every later UpdateSplashStatus call has a
        ' visible form to write to. DisplaySplashScreen does nothing when BolEnableGUI is off.
        Me.DisplaySplashScreen(True, myFrmSplashScreen)

        ' FrmMainAccess is assigned just above, before this point, because the selection and
        ' display calls further down go through it rather than through Me.
        UpdateSplashStatus("Creating Results Directory and Logfile", myFrmSplashScreen)

        'Calling the DirectoryCreate function to create the log file directory since it will be needed later
        DirectoryCreate(StrLogDirectory)

        'Calling the WriteLineToLogFile function to start the log file
        WriteLineToLogFile("RAPIER " & FileVersion(StrRAPIERDirectory & "\rapier.exe") & " started")

        WriteLineToLogFile("Results Directory: " & StrLogDirectory)

        UpdateSplashStatus("Importing Modules", myFrmSplashScreen)
        WriteLineToLogFile("Importing Modules")

        ' ImportModules fills LVModules in ArrModules order. The selection calls that follow
        ' address list items by their position in ArrModules, so they must run after it.
        Call ImportModules()

        ' StrSelectMode is compared case-sensitively against exactly "Fast", "Slow" or "All". Any
        ' other value leaves every module unchecked before the individual inclusions below.
        If StrSelectMode = "Fast" Then
            FrmMainAccess.SelectFastScan()
        ElseIf StrSelectMode = "Slow" Then
            FrmMainAccess.SelectSlowScan()
        ElseIf StrSelectMode = "All" Then
            FrmMainAccess.SelectAllScan()
        End If

        ' Individual inclusions are applied after the mode preset and only ever check items, so
        ' they add to it. IsArray skips this step when the list was never filled as an array.
        If IsArray(ArrModulesIncludedList) Then
            For Each StrModule In ArrModulesIncludedList
                FrmMainAccess.SelectIndividualModule(StrModule)
            Next
        End If

        'if StrRAPIERRunDescription has been set, then change textbox value to reflect
        If Not (StrRAPIERRunDescription = "") Then
            Me.TbRAPIERRunDescription.Text = StrRAPIERRunDescription
        End If

        ' Both flags are forced on at every load, so any value they held before this point is
        ' replaced.
        BolZIPResults = True
        BolUploadResults = True


        'If OnlineCheck has been turned on, attemt to connect to the server and update
        If BolOnlineCheck = True Then
            UpdateSplashStatus("Testing connection to server", myFrmSplashScreen)

            WriteLineToLogFile("Testing connection to server")

            ' Only a successful connection test leads to the post-update recheck, the first-run
            ' prompt and the auto-update modes. A failed test falls to the Offline branch, which
            ' shows the main form without checking versions.
            If TestUploadConnection(True) = True Then
                UpdateSplashStatus("Connection to server successful", myFrmSplashScreen)

                WriteLineToLogFile("Connection to server successful")

                Call OnlineStatusUpdate("Online")

                ' A command line containing " updated" (leading space included) means the program
                ' restarted after replacing its executable. The splash is dropped and the main
                ' form shown first, so the re-verification and any UpdateVersion message box
                ' appear over the main window.
                If InStr(Environment.CommandLine, " updated") > 0 Then

                    Dim StrLocalChecksum As String
                    Dim StrRemoteChecksum As String

                    WriteLineToLogFile("Detected that RAPIER.exe was just updated, reverifying all modules")

                    Call DisplaySplashScreen(False, myFrmSplashScreen)
                    Call DisplayMainScreen(True, FrmMainAccess)

                    UpdateSplashStatus("Checking to see if version is current", myFrmSplashScreen)

                    WriteLineToLogFile("Checking to see if version is current")

                    ' Both values are whole-directory SHA1 summaries. Any difference, not only a
                    ' changed executable, triggers a full UpdateVersion.
                    StrLocalChecksum = DirectorySHA1Checksum(StrRAPIERDirectory)
                    StrRemoteChecksum = HTTPDirectorySHA1ChecksumCheck("\")

                    WriteLineToLogFile("Local Checksum: " & StrLocalChecksum)
                    WriteLineToLogFile("Remote Checksum: " & StrRemoteChecksum)

                    If Not (StrLocalChecksum = StrRemoteChecksum) Then
                        UpdateSplashStatus("Since Local and Remote Checksums were not equal, running an update", myFrmSplashScreen)
                        WriteLineToLogFile("Since Local and Remote Checksums were not equal, running an update")
                        Call UpdateVersion()
                    End If
                ElseIf Me.LVModules.Items.Count = 1 AndAlso Me.LVModules.Items(0).Text = "No Modules Found" Then
                    WriteLineToLogFile("Since no modules were found, asking user if they would like to run an update now")
                    Call DisplaySplashScreen(False, myFrmSplashScreen)
                    Call DisplayMainScreen(True, FrmMainAccess)

                    If MsgBox("Since you currently have no modules loaded, would you like to perform an update now?", MsgBoxStyle.YesNo, "First Run") = MsgBoxResult.Yes Then
                        WriteLineToLogFile("User said yes")
                        UpdateVersion()
                    Else
                        WriteLineToLogFile("User said no")

                    End If
                End If

                ' This block runs whether or not a branch above already checked or updated. Modes
                ' are compared in lower case: full, updateonly and checkonly check the version,
                ' and any other value skips the check and shows the main form.
                If LCase(StrAutoUpdateMode) = "full" Or LCase(StrAutoUpdateMode) = "updateonly" Or LCase(StrAutoUpdateMode) = "checkonly" Then

                    Dim StrLocalChecksum As String
                    Dim StrRemoteChecksum As String

                    UpdateSplashStatus("Checking to see if version is current", myFrmSplashScreen)

                    WriteLineToLogFile("Checking to see if version is current")


                    StrLocalChecksum = DirectorySHA1Checksum(StrRAPIERDirectory)
                    StrRemoteChecksum = HTTPDirectorySHA1ChecksumCheck("\")

                    WriteLineToLogFile("Local Checksum: " & StrLocalChecksum)
                    WriteLineToLogFile("Remote Checksum: " & StrRemoteChecksum)

                    ' On a mismatch, checkonly logs and calls EndProgram(1) before any prompt. The
                    ' other two modes hide the splash, show the main form and ask the user.
                    If Not (StrLocalChecksum = StrRemoteChecksum) Then
                        Call DisplaySplashScreen(False, myFrmSplashScreen)

                        If LCase(StrAutoUpdateMode) = "checkonly" Then
                            WriteLineToLogFile("Version not current")
                            WriteLineToLogFile("AutoUpdate mode set to " & StrAutoUpdateMode & ".  Exiting.")
                            Call EndProgram(1)
                        Else
                            WriteLineToLogFile("Version not current, asking user if they would like to run an update now")
                            Call DisplayMainScreen(True, FrmMainAccess)
                        End If

                        ' Declining leaves the installed files as they are. In full mode the
                        ' program then carries on into normal use with the older version.
                        If MsgBox("A new version of RAPIER is available.  Would you like to update now?", MsgBoxStyle.YesNo, "New Version Available") = MsgBoxResult.Yes Then
                            WriteLineToLogFile("User said yes")
                            UpdateVersion()
                        Else
                            WriteLineToLogFile("User said no")
                        End If

                        ' updateonly ends with code 1 whatever the user answered, so the exit code
                        ' reports that a mismatch was found.
                        If LCase(StrAutoUpdateMode) = "updateonly" Then
                            WriteLineToLogFile("AutoUpdate mode set to " & StrAutoUpdateMode & ".  Exiting.")

                            Call EndProgram(1)

                        End If
                    Else
                        UpdateSplashStatus("Version has been verified current", myFrmSplashScreen)

                        WriteLineToLogFile("Version has been verified current")

                        ' When the version is current, only full continues into the GUI.
                        ' updateonly and checkonly end with code 0, so code 0 versus 1 tells a
                        ' caller whether the installation was current.
                        If LCase(StrAutoUpdateMode) = "full" Then
                            Call DisplaySplashScreen(False, myFrmSplashScreen)
                            Call DisplayMainScreen(True, FrmMainAccess)
                        Else
                            Call DisplaySplashScreen(False, myFrmSplashScreen)

                            WriteLineToLogFile("AutoUpdate mode set to " & StrAutoUpdateMode & ".  Exiting.")
                            Call EndProgram(0)
                        End If
                    End If
                Else
                    UpdateSplashStatus("AutoUpdate check disabled", myFrmSplashScreen)

                    WriteLineToLogFile("AutoUpdate check disabled")

                    Call DisplaySplashScreen(False, myFrmSplashScreen)
                    Call DisplayMainScreen(True, FrmMainAccess)
                End If
            Else
                UpdateSplashStatus("Connection to server unsuccessful", myFrmSplashScreen)

                WriteLineToLogFile("Connection to server unsuccessful")

                Call OnlineStatusUpdate("Offline")
                Call DisplaySplashScreen(False, myFrmSplashScreen)
                Call DisplayMainScreen(True, FrmMainAccess)
            End If

        Else
            UpdateSplashStatus("Online Check Disabled", myFrmSplashScreen)

            WriteLineToLogFile("Online Check Disabled")

            Call OnlineStatusUpdate("Offline")
            Call DisplaySplashScreen(False, myFrmSplashScreen)
            Call DisplayMainScreen(True, FrmMainAccess)
        End If

        'End splash screen

        If BolEnableGUI = True Then  'GUI ENABLED
            WriteLineToLogFile("RAPIER GUI Loaded Successfully")

            ' A remote run locks the remote checkbox, Cancel, and the File and Help menus. It then
            ' runs the preselected modules at once and ends with code 0 without waiting for user
            ' input.
            If BolRemoteRun = True Then
                Me.CbRemote.Enabled = False
                BtnCancel.Enabled = False
                FileToolStripMenuItem.Enabled = False
                HelpToolStripMenuItem.Enabled = False

                Call RunRAPIER()

                WriteLineToLogFile("RAPIER run complete.  Exiting")
                Call EndProgram(0)

            End If
        Else    'GUI DISABLED
            ' Without a GUI the preselected modules run immediately. RunRAPIER's description check
            ' then requires StrRAPIERRunDescription to be non-empty when
            ' BolRAPIERRunDescriptionRequired is set.
            WriteLineToLogFile("RAPIER GUI Disabled.  Running RAPIER silently...")

            Call RunRAPIER()

            WriteLineToLogFile("RAPIER run complete.  Exiting")
            Call EndProgram(0)
        End If

    End Sub
    Private Sub ClearSelectionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearSelectionsToolStripMenuItem.Click
        Call ClearSelections()
    End Sub

    Private Sub BtnSelectSlowScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectSlowScan.Click
        Call SelectSlowScan()
    End Sub

    Private Sub BtnSelectFastScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectFastScan.Click
        Call SelectFastScan()
    End Sub

    Private Sub SelectFastScanToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectFastScanToolStripMenuItem.Click
        Call SelectFastScan()
    End Sub

    Private Sub SelectSlowScanToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectSlowScanToolStripMenuItem.Click
        Call SelectSlowScan()
    End Sub

    Private Sub SelectAllScanToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllScanToolStripMenuItem.Click
        Call SelectAllScan()
    End Sub

    Private Sub OpenResultsDirectoryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenResultsDirectoryToolStripMenuItem.Click
        Call OpenResultsDirectory()
    End Sub

    ''' <summary>
    ''' Runs the same UpdateVersion as startup, which disables the interface and re-imports the
    ''' modules when anything changed.
    ''' </summary>
    Private Sub UpdateVersionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateVersionToolStripMenuItem.Click
        Call UpdateVersion()
    End Sub

    Private Sub UploadResultsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadResultsToolStripMenuItem.Click
        Dim FrmUploadResults As New FrmUploadResults

        Call FrmUploadResults.ShowDialog()
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Dim FrmOptions As New FrmOptions

        Call FrmOptions.ShowDialog()
    End Sub

    ''' <summary>
    ''' The help file must be in the tools folder under StrRAPIERDirectory. Otherwise a critical
    ''' message names the folder that was searched.
    ''' </summary>
    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click

        Dim StrRAPIERchmFile As String

        StrRAPIERchmFile = StrRAPIERDirectory & "\tools\RAPIER.chm"

        If FileExists(StrRAPIERchmFile) = True Then
            System.Windows.Forms.Help.ShowHelp(Me, StrRAPIERchmFile, HelpNavigator.TableOfContents)
        Else
            MsgBox("RAPIER.chm not found in " & StrRAPIERDirectory & "\tools", MsgBoxStyle.Critical)
        End If


    End Sub

    Private Sub RunToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunToolStripMenuItem.Click
        Call RunRAPIER()
    End Sub
    ''' <summary>
    ''' The button and the Run menu item both go through RunRAPIER, so any change to run rules
    ''' belongs there.
    ''' </summary>
    Private Sub BtnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRun.Click
        Call RunRAPIER()
    End Sub
    ''' <summary>
    ''' Only raises a flag that RunRAPIER reads before starting each module, so the module currently
    ''' running finishes first.
    ''' </summary>
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Call CancelRAPIER()
    End Sub
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim AboutBox As New AboutBox

        Call AboutBox.ShowDialog()
    End Sub

    ''' <summary>
    ''' The main form is faded out and closed before EndProgram(0) is called.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Call DisplayMainScreen(False, FrmMainAccess)
        Call EndProgram(0)
    End Sub
    ''' <summary>
    ''' Clicking the icon of a checked module that shows image 1 opens ConfigureModule for it. The
    ''' hit zone is screen X strictly between form Left + list Left + 24 and 15 pixels beyond; with
    ''' form Left 100 and list Left 10 that is X 135 to 148. Any exception, such as no item being
    ''' selected, is swallowed and the click does nothing.
    ''' </summary>
    Private Sub LVModules_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LVModules.MouseUp
        Dim StrSelectedModule As String
        Dim LngLeftMin As Integer
        Dim LngLeftMax As Integer

        LngLeftMin = System.Windows.Forms.Form.ActiveForm.Left + LVModules.Left + 24
        LngLeftMax = LngLeftMin + 15

        Try
            If LVModules.SelectedItems.Item(0).ImageIndex = 1 Then
                If System.Windows.Forms.Cursor.Position.X > LngLeftMin And System.Windows.Forms.Cursor.Position.X < LngLeftMax Then
                    ' The module name is the item text up to the first hyphen: "Foo-Collects data"
                    ' gives InStr 4 and Left(..., 3) = "Foo".
                    StrSelectedModule = Microsoft.VisualBasic.Left(LVModules.SelectedItems.Item(0).Text, InStr(LVModules.SelectedItems.Item(0).Text, "-") - 1)
                    Call ConfigureModule(StrSelectedModule)
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so e.CurrentValue holds the old state. An
    ''' item being checked gets image 1, the icon MouseUp looks for, and one being unchecked returns
    ''' to image 0. Items added without an image are left untouched.
    ''' </summary>
    Private Sub LVModules_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LVModules.ItemCheck
        Try
            If LVModules.Items(e.Index).ImageIndex = 0 Or LVModules.Items(e.Index).ImageIndex = 1 Then
                If e.CurrentValue = CheckState.Unchecked Then
                    LVModules.Items(e.Index).ImageIndex = 1
                ElseIf e.CurrentValue = CheckState.Checked Then
                    LVModules.Items(e.Index).ImageIndex = 0
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Writes the text to the splash and forces a repaint, then sleeps if DateDiff counts less than
    ''' one second since the previous status. A difference of 0 gives Sleep((1 - 0) * 1000) = 1000
    ''' ms, so rapid steps stay readable. The timestamp is reset afterwards, so the next call
    ''' measures from now.
    ''' </summary>
    Private Sub UpdateSplashStatus(ByVal StrStatusText As String, ByVal myFrmSplashScreen As FrmSplashScreen)
        Dim ObjSecondsSinceUpdate As Object

        myFrmSplashScreen.LblSplashStatus.Text = StrStatusText
        myFrmSplashScreen.LblSplashStatus.Refresh()

        ObjSecondsSinceUpdate = DateDiff(DateInterval.Second, DTSplashStatusUpdate, Now)

        Select Case ObjSecondsSinceUpdate
            Case Is < 1
                Thread.Sleep((1 - ObjSecondsSinceUpdate) * 1000)

        End Select

        DTSplashStatusUpdate = Now
    End Sub

    ''' <summary>
    ''' Does nothing when BolEnableGUI is off. Showing fades the splash in over 101 steps, from
    ''' opacity 0.00 to 1.00. Hiding fades it out in six steps (1.0, 0.8 ... 0.0) and then closes
    ''' it.
    ''' </summary>
    Private Sub DisplaySplashScreen(ByVal BolShow As Boolean, ByVal myFrmSplashScreen As FrmSplashScreen)
        Dim IntCount As Integer

        If BolEnableGUI = True Then
            If BolShow = True Then
                myFrmSplashScreen.Show()

                For IntCount = 0 To 100
                    myFrmSplashScreen.Opacity = IntCount / 100
                    myFrmSplashScreen.Refresh()
                Next IntCount
            Else
                For IntCount = 0 To 5
                    myFrmSplashScreen.Opacity = (5 - IntCount) / 5
                    myFrmSplashScreen.Refresh()
                Next IntCount

                myFrmSplashScreen.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The same GUI-only fade for the main form, using six steps (0, 0.2 ... 1.0). Showing also
    ''' brings the form to the front over the closing splash, and hiding ends in Close, which raises
    ''' FrmMain_Closing.
    ''' </summary>
    Private Sub DisplayMainScreen(ByVal BolShow As Boolean, ByVal myFrmMain As FrmMain)
        Dim IntCount As Integer

        If BolEnableGUI = True Then
            If BolShow = True Then
                myFrmMain.Show()
                myFrmMain.BringToFront()

                For IntCount = 0 To 5
                    myFrmMain.Opacity = IntCount / 5
                    myFrmMain.Refresh()
                Next IntCount
            Else
                For IntCount = 0 To 5
                    myFrmMain.Opacity = (5 - IntCount) / 5
                    myFrmMain.Refresh()
                Next IntCount

                myFrmMain.Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the list view from ArrModules, which BuildModuleList fills. Each item text is the
    ''' name &amp; "-" &amp; the entry's fourth field, and entries whose fifth field is non-empty
    ''' get image 0, which makes them eligible for the configuration icon. A second pass flags items
    ''' whose module folder fails ValidateModuleRequiredFiles.
    ''' </summary>
    Public Sub ImportModules()

        Dim StrModule() As String
        Dim StrModuleFolderName As String
        Dim StrModuleFolder As String
        Dim StrScriptPath As String
        Dim IntModulesLoop As Integer = 0

        If DirectoryExists(StrModuleDirectory) = True Then
            Call BuildModuleList()

            For Each StrModule In ArrModules
                If StrModule(4) <> "" Then
                    LVModules.Items.Add(StrModule(0) & "-" & StrModule(3), 0)
                Else
                    LVModules.Items.Add(StrModule(0) & "-" & StrModule(3))
                End If

                WriteLineToLogFile(vbTab & "Added " & StrModule(0) & " to the Module List")

            Next StrModule

            Dim LVModulesItem As ListViewItem

            ' IntModulesLoop tracks the position of LVModulesItem, so a flagged item can be
            ' addressed by index. The appended marker keeps the leading "name-", so later name
            ' matching still finds the module.
            For Each LVModulesItem In LVModules.Items
                For Each StrModule In ArrModules
                    If StrModule(0) = Microsoft.VisualBasic.Left(LVModulesItem.Text, InStr(LVModulesItem.Text, "-") - 1) Then

                        StrScriptPath = StrModule(1)
                        ' The folder is the script path up to its last backslash:
                        ' "C:\R\Modules\Foo\run.bat" gives "C:\R\Modules\Foo", with folder name
                        ' "Foo". Only the first ArrModules entry with a matching name is
                        ' validated, and the inner loop exits either way.
                        StrModuleFolder = Microsoft.VisualBasic.Mid(StrScriptPath, 1, InStrRev(StrScriptPath, "\") - 1)
                        StrModuleFolderName = Microsoft.VisualBasic.Mid(StrModuleFolder, InStrRev(StrModuleFolder, "\") + 1, Len(StrScriptPath))

                        If ValidateModuleRequiredFiles(StrModuleFolder) = False Then
                            LVModules.Items(IntModulesLoop).BackColor = System.Drawing.Color.LightGray
                            LVModules.Items(IntModulesLoop).ForeColor = System.Drawing.Color.Red
                            LVModules.Items(IntModulesLoop).Text = LVModules.Items(IntModulesLoop).Text & " !!!MISSING REQUIRED FILES!!!"
                            Exit For
                        Else
                            Exit For
                        End If
                    End If
                Next StrModule
                IntModulesLoop = IntModulesLoop + 1
            Next LVModulesItem
        Else
            WriteLineToLogFile("No Modules Found")

            ' FrmMain_Load tests for this exact text, as the only item in the list, to offer a
            ' first-run update.
            LVModules.Items.Add("No Modules Found", 0)
        End If

    End Sub
    ''' <summary>
    ''' Only sets the shared BolCancelFlag. RunRAPIER checks it before starting each module and
    ''' resets it once the cancellation has been reported.
    ''' </summary>
    Public Sub CancelRAPIER()

        WriteLineToLogFile("Canceling RAPIER")

        BolCancelFlag = True

    End Sub
    ''' <summary>
    ''' Validates the run description and collects the checked modules in list order. When the
    ''' remote checkbox is clear, it runs them locally: optional forensic snapshots, per-module
    ''' timing, optional results copy, zip, upload and email, and an event log summary. When the
    ''' checkbox is ticked, it packages the modules and starts them on another machine through
    ''' RemoteExec.exe. The interface is disabled throughout and re-enabled at the end of both
    ''' paths.
    ''' </summary>
    Public Sub RunRAPIER()

        'Modules variable used to determine which modules to run
        '1-row of module name
        '2-row of script name
        Dim StrModules() As String
        ' Starts as a jagged array with one empty slot. The collection loop grows it and the trim
        ' after the loop sizes it to the exact count.
        Dim StrSelectedModules(0)() As String

        'ModulesItem variable used read through list of modules in the listview to determine which modules are checked
        Dim ModulesItem As ListViewItem

        'Date variables used to store start and stop date/times
        Dim ModuleStopDT As Date
        Dim ModuleStartDT As Date
        Dim TotalStartDT As Date
        Dim TotalStopDT As Date
        Dim ZIPStartDT As Date
        Dim ZIPStopDT As Date
        Dim UploadStartDT As Date
        Dim UploadStopDT As Date

        'Variables to store total diffrence in seconds between bigining of last module and last module finishing for execution and total time
        Dim ModuleSecondsDiff As Long
        Dim TotalSecondsDiff As Long
        Dim ZIPSecondsDiff As Long
        Dim UploadSecondsDiff As Long

        Dim TotalModulesLoop As Integer = 0

        Dim StrCommandLineOptions As String
        Dim StrModulesIncluded As String

        Dim IntModuleRetCode As Integer

        Dim IntSelectedModules As Integer = 0

        WriteLineToLogFile("Running RAPIER")

        ' When a description is optional, a typed description replaces the stored one only if the
        ' box is non-empty, differs from it, and is not the placeholder "Enter Description".
        If BolRAPIERRunDescriptionRequired = False AndAlso (TbRAPIERRunDescription.Text <> StrRAPIERRunDescription And TbRAPIERRunDescription.Text <> "" And TbRAPIERRunDescription.Text <> "Enter Description") Then
            StrRAPIERRunDescription = TbRAPIERRunDescription.Text
        End If

        ' And binds tighter than Or. The run therefore proceeds when a description is not
        ' required, when the GUI box holds real text, or when the GUI is off and
        ' StrRAPIERRunDescription is already non-empty.
        If BolRAPIERRunDescriptionRequired = False Or (BolRAPIERRunDescriptionRequired = True And (BolEnableGUI = True And TbRAPIERRunDescription.Text <> "" And TbRAPIERRunDescription.Text <> "Enter Description") Or BolEnableGUI = False And StrRAPIERRunDescription <> "") Then
            If BolEnableGUI = True And TbRAPIERRunDescription.Text <> StrRAPIERRunDescription And TbRAPIERRunDescription.Text <> "" And TbRAPIERRunDescription.Text <> "Enter Description" Then
                StrRAPIERRunDescription = TbRAPIERRunDescription.Text
            End If

            WriteLineToLogFile("RAPIER Run Description: " & StrRAPIERRunDescription)

            ' Checked items are visited in list order and matched to ArrModules by the name before
            ' the first hyphen; each match stores {name, script path}. ReDim Preserve keeps one
            ' spare slot at the end, so after two matches the upper bound is 2.
            For Each ModulesItem In LVModules.CheckedItems
                For Each StrModules In ArrModules
                    If StrModules(0) = Microsoft.VisualBasic.Left(ModulesItem.Text, InStr(ModulesItem.Text, "-") - 1) Then
                        ReDim Preserve StrSelectedModules(IntSelectedModules + 1)
                        StrSelectedModules(IntSelectedModules) = New String() {StrModules(0), StrModules(1)}

                        IntSelectedModules = IntSelectedModules + 1

                        Exit For
                    End If
                Next StrModules
            Next ModulesItem

            If IntSelectedModules > 0 Then
                ' Drops the spare slot: two selected modules end with upper bound 1. With no match
                ' the array keeps its single empty slot, but the count check below stops the run.
                ReDim Preserve StrSelectedModules(IntSelectedModules - 1)
            End If

            If IntSelectedModules > 0 Then
                ' TotalStartDT is taken before the local/remote split, so the remote total also
                ' includes the authentication dialog and package generation.
                TotalStartDT = Now()

                Call InterfaceChange("Disable", True)
                If BolRemoteRun = True Then
                    BtnCancel.Enabled = False
                End If
                ' Cleared before starting, so a cancel pressed after an earlier run cannot stop
                ' this one.
                BolCancelFlag = False

                If Me.CbRemote.Checked = False Then

                    ' The pre-snapshot is taken before any module executes, giving
                    ' DiffForensicSnapshots a baseline to compare with the post-snapshot.
                    If BolForensicIntegrityCheck = True Then
                        InterfaceChange("Disable", True)

                        WriteLineToLogFile("Forensic Integrity Check enabled.  Running Pre-Snapshot")

                        UpdateStatus("Running Forensic Integrity Pre-Snapshot")

                        Call GenerateForensicSnapshot("Pre")
                    End If

                    For Each StrModules In StrSelectedModules
                        ' A cancellation skips every module not yet started. The module already
                        ' running is not interrupted.
                        If BolCancelFlag = False Then
                            UpdateStatus("Running " & StrModules(0))
                            ' Reported before the counter increments, so the bar shows completed
                            ' modules: with three selected it reads 0, 1 and 2 of 3 as each one
                            ' starts.
                            UpdateProgressIndicator(TotalModulesLoop, IntSelectedModules)
                            LVModules.CheckedItems.GetEnumerator.MoveNext()
                            TotalModulesLoop = TotalModulesLoop + 1
                            'Start time
                            ModuleStartDT = Now()

                            ' The form is repainted before and after the module call, so the new
                            ' status and progress are drawn around it.
                            Me.Refresh()

                            IntModuleRetCode = RunRAPIERModule(StrModules(1))

                            Me.Refresh()
                            'stop time
                            ModuleStopDT = Now()

                            'get the difference in seconds and store it
                            ModuleSecondsDiff = DateDiff(DateInterval.Second, ModuleStartDT, ModuleStopDT)

                            WriteLineToLogFile("Module " & StrModules(0) & " took " & CStr(ModuleSecondsDiff) & " seconds to execute")
                            'store module name for summary
                            StrModulesIncluded = StrModulesIncluded & StrModules(0) & vbNewLine

                        End If
                    Next StrModules

                    ' Removes the final two characters, the trailing vbNewLine: "A" & vbNewLine &
                    ' "B" & vbNewLine becomes "A" & vbNewLine & "B".
                    StrModulesIncluded = Microsoft.VisualBasic.Left(StrModulesIncluded, Len(StrModulesIncluded) - 2)

                    TotalStopDT = Now()

                    ' Measured from TotalStartDT, so the total includes the forensic pre-snapshot
                    ' but not the post-snapshot, zip or upload, which are timed separately.
                    TotalSecondsDiff = DateDiff(DateInterval.Second, TotalStartDT, TotalStopDT)

                    If BolCancelFlag = False Then
                        UpdateStatus("Finished running all modules")

                        If BolForensicIntegrityCheck = True Then
                            WriteLineToLogFile("Forensic Integrity Check enabled.  Running Post-Snapshot")

                            UpdateStatus("Running Forensic Integrity Post-Snapshot")

                            ' The total is stored in the shared LngTotalExecutionSeconds
                            ' immediately before the post-snapshot and diff run.
                            LngTotalExecutionSeconds = TotalSecondsDiff

                            Call GenerateForensicSnapshot("Post")

                            WriteLineToLogFile("Determining differences between pre and post snapshots")

                            UpdateStatus("Calculating Forensic Integrity Differences")

                            Call DiffForensicSnapshots()

                            WriteLineToLogFile("Forensic Integrity report generated")
                        End If

                        ' Retention applies only to remote runs that have both the flag and a path
                        ' set. The directory is checked again after creation, so the copy is
                        ' attempted only if it now exists. The source is three levels above
                        ' StrLogDirectory.
                        If BolRemoteRun = True And BolRemoteResultsRetain = True And StrRemoteResultsPath <> "" Then
                            UpdateStatus("Retaining Results From Remote Run")

                            If DirectoryExists(StrRemoteResultsPath) = False Then
                                WriteLineToLogFile("Creating directory for remote results: " & StrRemoteResultsPath)
                                Call DirectoryCreate(StrRemoteResultsPath)
                            End If
                            If DirectoryExists(StrRemoteResultsPath) = True Then
                                WriteLineToLogFile("Copying results to: " & StrRemoteResultsPath)
                                Call DirectoryCopy(StrLogDirectory & "\..\..\..\", StrRemoteResultsPath)
                            End If
                        End If

                        UpdateStatus("Zipping Results")
                        ZIPStartDT = Now()
                        Call GenerateZipFile()

                        ZIPStopDT = Now()

                        ZIPSecondsDiff = DateDiff(DateInterval.Second, ZIPStartDT, ZIPStopDT)

                        ' Upload runs only when both BolUploadResults and BolOnline are true; when
                        ' it is skipped, UploadSecondsDiff stays 0. SendEmail with the module list
                        ' runs only after a successful upload.
                        If BolUploadResults = True And BolOnline = True Then
                            UpdateStatus("Uploading Results")
                            UploadStartDT = Now()

                            If UploadResultsZipFile(StrRAPIERZipFile) = False Then
                                WriteLineToLogFile("Upload of results file failed")

                                UploadStopDT = Now()

                                MsgBox("Upload of results file failed.  Please try again.", MsgBoxStyle.Critical, "Error uploading results")
                            Else
                                Call SendEmail(StrModulesIncluded)

                                UploadStopDT = Now()
                            End If

                            UploadSecondsDiff = DateDiff(DateInterval.Second, UploadStartDT, UploadStopDT)
                        End If

                        ' The same timings go to the application event log, the log file and, for
                        ' interactive local runs, a system-modal message box.
                        Call WriteApplicationEventLogEntry("RAPIER Run: " & StrRAPIERRunDescription & vbNewLine _
                                                          & "Total Module Execution Time: " & CStr(TotalSecondsDiff) & " seconds" & vbNewLine _
                                                          & "ZIP Time: " & CStr(ZIPSecondsDiff) & " seconds" & vbNewLine _
                                                          & "Upload Time: " & CStr(UploadSecondsDiff) & " seconds." & vbNewLine _
                                                          & "Modules included:" & vbNewLine _
                                                          & StrModulesIncluded)

                        UpdateStatus("Complete")

                        WriteLineToLogFile("All Modules have finished running" & vbNewLine _
                                          & "Total Module Execution Time: " & CStr(TotalSecondsDiff) & " seconds" & vbNewLine _
                                          & "ZIP Time: " & CStr(ZIPSecondsDiff) & " seconds" & _
                                          vbNewLine & "Upload Time: " & CStr(UploadSecondsDiff) & " seconds")

                        ' Remote runs get no completion box, so they can end unattended.
                        If BolEnableGUI = True And BolRemoteRun = False Then
                            MsgBox("All Modules have finished running" & vbNewLine _
                                    & "Total Module Execution Time: " & CStr(TotalSecondsDiff) & " seconds" & vbNewLine _
                                    & "ZIP Time: " & CStr(ZIPSecondsDiff) & " seconds" & vbNewLine _
                                    & "Upload Time: " & CStr(UploadSecondsDiff) & " seconds", MsgBoxStyle.SystemModal, "RAPIER Run Complete")
                        End If
                    Else
                        ' Reset here as well, so the next run starts uncancelled.
                        BolCancelFlag = False

                        UpdateStatus("Canceled")

                        WriteLineToLogFile("RAPIER has been canceled" & vbNewLine & "Total Module Execution Time: " & CStr(TotalSecondsDiff) & " seconds")

                        MsgBox("RAPIER has been canceled" & vbNewLine & "Total Module Execution Time: " & CStr(TotalSecondsDiff) & " seconds", MsgBoxStyle.Exclamation)
                    End If

                    UpdateStatus("")

                    ' Resets the bar to 0 of the selected count.
                    Call UpdateProgressIndicator(0, IntSelectedModules)

                Else
                    ' Remote branch: FrmRemoteAuth fills the shared system name, user name and
                    ' password fields, or sets BolRemoteAuthCanceled.
                    Dim FrmRemoteAuth As New FrmRemoteAuth
                    Dim StrRemoteRunString As String
                    Dim StartRet As Integer


                    BolRemoteAuthCanceled = False

                    Call FrmRemoteAuth.ShowDialog()

                    ' The dialog is shown again until all three fields are non-empty or
                    ' BolRemoteAuthCanceled is set. Because And binds tighter than Or, cancelling
                    ' ends the loop even when fields are empty.
                    While Not (StrRemoteSystemName <> "" And StrRemoteUserName <> "" And StrRemotePassword <> "" Or BolRemoteAuthCanceled = True)
                        MsgBox("All three fields are required.  Please ensure no fields are empty.", MsgBoxStyle.Exclamation, "RAPIER Remote Authentication Error")
                        Call FrmRemoteAuth.ShowDialog()
                    End While

                    If BolRemoteAuthCanceled = False Then

                        UpdateStatus("Building Remote Command Line Options")

                        StrCommandLineOptions = BuildRemoteCommandLineArguments(StrSelectedModules)

                        WriteLineToLogFile("Remote Command Line Options=" & StrCommandLineOptions)
                        UpdateStatus("Generating RAPIER Remote package")

                        Call GenerateRemotePackage(StrSelectedModules, StrCommandLineOptions)

                        ' The system name, user name and password each pass through QuoteArgument,
                        ' so spaces or quotes stay within one argument. The package path is quoted
                        ' directly.
                        StrRemoteRunString = StrToolsDirectory & "\RemoteExec.exe " & QuoteArgument(StrRemoteSystemName) & " /c " & """" & StrRAPIERRemoteEXEFile & """ /u " & QuoteArgument(StrRemoteUserName) & " /p " & QuoteArgument(StrRemotePassword) & " /w C:\temp"

                        If BolRemoteRunInteractive = True Then
                            StrRemoteRunString = StrRemoteRunString & " /i"
                        End If

                        ' The /app value is c:\temp\ plus the file name after the last backslash
                        ' of StrRAPIEREXEFile; for example, "D:\out\pkg.exe" gives
                        ' "c:\temp\pkg.exe", matching the C:\temp folder passed with /w.
                        StrRemoteRunString = StrRemoteRunString & " /app c:\temp\" & Microsoft.VisualBasic.Mid(StrRAPIERRemoteEXEFile, InStrRev(StrRAPIERRemoteEXEFile, "\") + 1, Len(StrRAPIERRemoteEXEFile))

                        UpdateStatus("Running RAPIER Remote on " & StrRemoteSystemName & " as " & StrRemoteUserName)

                        ' Waits for RemoteExec.exe to finish before taking the stop time and
                        ' reporting completion.
                        StartRet = RunExternalApplicationWait(StrRemoteRunString, False, "")

                        TotalStopDT = Now()

                        TotalSecondsDiff = DateDiff(DateInterval.Second, TotalStartDT, TotalStopDT)

                        UpdateStatus("Complete")

                        WriteLineToLogFile("Remote RAPIER Run has completed" & vbNewLine _
                                          & "Total Module Execution Time: " & CStr(TotalSecondsDiff) & " seconds")

                        If BolEnableGUI = True Then
                            MsgBox("Remote RAPIER Run has completed" & vbNewLine _
                                    & "Total Module Execution Time: " & CStr(TotalSecondsDiff) & " seconds", MsgBoxStyle.SystemModal, "RAPIER Run Complete")
                        End If

                    Else
                        UpdateStatus("Remote RAPIER Run canceled")
                    End If
                End If

                ' Runs after both the local and the remote path, including a cancelled remote
                ' authentication.
                Call InterfaceChange("Enable", True)
            Else
                WriteLineToLogFile("No Modules were selected.  Please select at least one Module to run.")
                MsgBox("No Modules were selected.  Please select at least one Module to run", MsgBoxStyle.Exclamation, "No Modules Selected")
            End If
        Else
            WriteLineToLogFile("No RAPIER Description was provided.  Please enter a description to proceed.")
            MsgBox("No RAPIER Description was provided.  Please enter a description to proceed.", MsgBoxStyle.Exclamation, "No RAPIER Description provided")
        End If
    End Sub

    ''' <summary>
    ''' Blank text clears the label without writing an empty log line. RunRAPIER and UpdateVersion
    ''' use this to clear the status after finishing.
    ''' </summary>
    Public Sub UpdateStatus(ByVal StrText As String)
        'If string passed is not blank, write it to the log file
        If StrText <> "" Then
            WriteLineToLogFile(StrText)
        End If

        'Update the status bar with the passed string
        ToolStripStatusLabel1.Text = StrText
    End Sub

    ''' <summary>
    ''' Maximum is set before Value because a ProgressBar rejects a Value above its current Maximum,
    ''' as when a bar at Maximum 2 receives 3 of 5.
    ''' </summary>
    Public Sub UpdateProgressIndicator(ByVal IntModule As Integer, ByVal IntTotalModules As Integer)
        'Update the progress bar with the current module/total number of modules
        ToolStripProgressBar1.Maximum = IntTotalModules
        ToolStripProgressBar1.Value = IntModule
    End Sub

    ''' <summary>
    ''' Each list item is matched to ArrModules by position, which relies on ImportModules adding
    ''' one item per entry in the same order. A module is checked when its third field contains
    ''' "Fast" (case-sensitive) and unchecked otherwise.
    ''' </summary>
    Public Sub SelectFastScan()
        Dim StrModules() As String
        Dim IntModulesLoop As Integer = 0

        For Each StrModules In ArrModules
            If InStr(StrModules(2), "Fast") Then
                LVModules.Items(IntModulesLoop).Checked = True
            Else
                LVModules.Items(IntModulesLoop).Checked = False
            End If

            IntModulesLoop = IntModulesLoop + 1
        Next
    End Sub
    Public Sub SelectSlowScan()
        Dim StrModules() As String
        Dim IntModulesLoop As Integer = 0

        For Each StrModules In ArrModules
            ' InStr returns a position, so the Or of two positions is non-zero, and checks the
            ' item, when the field contains "Fast" or "Slow". The slow selection is therefore a
            ' superset of the fast one.
            If InStr(StrModules(2), "Fast") Or InStr(StrModules(2), "Slow") Then
                LVModules.Items(IntModulesLoop).Checked = True
            Else
                LVModules.Items(IntModulesLoop).Checked = False
            End If

            IntModulesLoop = IntModulesLoop + 1
        Next
    End Sub
    ''' <summary>
    ''' Checks every item by position. ClearSelections below is the same loop, unchecking instead.
    ''' </summary>
    Public Sub SelectAllScan()
        Dim StrModules() As String
        Dim IntModulesLoop As Integer = 0

        For Each StrModules In ArrModules
            LVModules.Items(IntModulesLoop).Checked = True

            IntModulesLoop = IntModulesLoop + 1
        Next
    End Sub
    Public Sub ClearSelections()
        Dim StrModules() As String
        Dim IntModulesLoop As Integer = 0

        For Each StrModules In ArrModules
            LVModules.Items(IntModulesLoop).Checked = False

            IntModulesLoop = IntModulesLoop + 1
        Next
    End Sub

    ''' <summary>
    ''' Case-insensitive substring match on module names: "ab" would check a module named "xAbc".
    ''' Only the first match in ArrModules order is checked, and nothing is ever unchecked.
    ''' </summary>
    Public Sub SelectIndividualModule(ByVal StrModuleName As String)
        Dim StrModules() As String
        Dim IntModulesLoop As Integer = 0

        For Each StrModules In ArrModules
            If InStr(LCase(StrModules(0)), LCase(StrModuleName)) Then
                LVModules.Items(IntModulesLoop).Checked = True

                Exit For
            End If

            IntModulesLoop = IntModulesLoop + 1
        Next
    End Sub

    ''' <summary>
    ''' Any value other than "Disable" enables. With BolRunningRAPIER set, Run and Cancel swap
    ''' visibility so only one shows; UpdateVersion passes False to leave them as they are. The
    ''' upload menu is touched only when BolOnline is true, so when offline it stays as
    ''' OnlineStatusUpdate left it.
    ''' </summary>
    Public Sub InterfaceChange(ByVal StrEnableDisable As String, ByVal BolRunningRAPIER As Boolean)
        Dim BolEnableInterface As Boolean

        If StrEnableDisable = "Disable" Then
            BolEnableInterface = False
        Else
            BolEnableInterface = True
        End If

        Me.BtnRun.Enabled = BolEnableInterface

        If BolRunningRAPIER = True Then
            Me.BtnRun.Visible = BolEnableInterface
            Me.BtnCancel.Enabled = Not BolEnableInterface
            Me.BtnCancel.Visible = Not BolEnableInterface
        End If

        Me.LVModules.Enabled = BolEnableInterface
        Me.BtnSelectFastScan.Enabled = BolEnableInterface
        Me.BtnSelectSlowScan.Enabled = BolEnableInterface
        Me.UpdateVersionToolStripMenuItem.Enabled = BolEnableInterface

        If BolOnline = True Then
            Me.UploadResultsToolStripMenuItem.Enabled = BolEnableInterface
        End If

    End Sub

    'Needs to be called when changes are made to items on the menu so the items look like they have been unselected
    Public Sub RefreshForm()
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Any status containing "Online" (case-sensitive) shows a green Online label and enables the
    ''' update and upload menus. Anything else shows a red Offline label and disables both.
    ''' </summary>
    Public Sub OnlineStatusUpdate(ByVal StrStatus As String)
        If InStr(StrStatus, "Online") Then
            Me.LblConnectionStatus.Text = "Online"
            Me.LblConnectionStatus.ForeColor = System.Drawing.Color.Green

            Me.UpdateVersionToolStripMenuItem.Enabled = True
            Me.UploadResultsToolStripMenuItem.Enabled = True
        Else
            Me.LblConnectionStatus.Text = "Offline"
            Me.LblConnectionStatus.ForeColor = System.Drawing.Color.Red

            Me.UpdateVersionToolStripMenuItem.Enabled = False
            Me.UploadResultsToolStripMenuItem.Enabled = False

        End If
    End Sub
    ''' <summary>
    ''' Walks the HTTP listing at StrURL recursively. Each entry is {name, kind}, and any kind other
    ''' than "file" is descended into as a folder. Each remote file is mapped to a local path and
    ''' fetched when it is missing or outdated; a RAPIER.exe match is only recorded for later
    ''' replacement.
    ''' </summary>
    Public Sub UpdateFromURL(ByVal StrURL)
        Dim StrLocalInstalledFilename As String
        Dim StrRemoteInstalledFilename As String
        Dim StrLocalChecksum As String
        Dim StrRemoteChecksum As String
        Dim StrLocalMD5Checksum As String
        Dim StrRemoteMD5Checksum As String


        Dim StrFilesFolders()() As String

        Dim StrVersionDateSizeArray() As String
        Dim StrTFN() As String
        Dim BolModuleUpdate As Boolean
        Dim StrNewURL As String

        StrFilesFolders = HTTPDirectoryListing(StrURL)

        For Each StrTFN In StrFilesFolders
            StrNewURL = StrURL & "/" & StrTFN(0)
            If StrTFN(1) = "file" Then
                ' The local path is built by removing the StrCurrentVersionURL prefix from the
                ' URL, turning slashes into backslashes, and appending the result to
                ' StrRAPIERDirectory. An entry at the current-version URL & "/tools/x.dll" maps to
                ' StrRAPIERDirectory & "\tools\x.dll".
                StrLocalInstalledFilename = Microsoft.VisualBasic.Mid(StrNewURL, Len(StrCurrentVersionURL) + 1, Len(StrNewURL))
                StrRemoteInstalledFilename = StrLocalInstalledFilename
                StrLocalInstalledFilename = StrRAPIERDirectory & Replace(StrLocalInstalledFilename, "/", "\")
                BolModuleUpdate = False

                ' Entries whose full path resolves outside the RAPIER directory, for example
                ' through ".." segments in a listed name, are skipped before any comparison or
                ' write.
                If IsPathInsideDirectory(StrLocalInstalledFilename, StrRAPIERDirectory) = False Then
                    WriteLineToLogFile("Skipping " & StrRemoteInstalledFilename & " since it resolves outside of " & StrRAPIERDirectory)
                    Continue For
                End If

                If FileExists(StrLocalInstalledFilename) = True Then
                    UpdateStatus("Checking SHA1 of " & StrRemoteInstalledFilename)
                    StrRemoteChecksum = HTTPFileSHA1ChecksumCheck(StrNewURL)

                    StrLocalChecksum = FileSHA1Checksum(StrLocalInstalledFilename)

                    If Len(StrRemoteChecksum) = 40 And Len(StrLocalChecksum) = 40 Then
                        If StrLocalChecksum = StrRemoteChecksum Then
                            WriteLineToLogFile(StrRemoteInstalledFilename & " is up to date, no need to update")
                        Else
                            WriteLineToLogFile("Local=" & StrLocalChecksum & vbNewLine & "Remote=" & StrRemoteChecksum)

                            BolModuleUpdate = True
                        End If
                    Else
                        WriteLineToLogFile("Not able to compute SHA1 accurately of " & StrRemoteInstalledFilename)

                        UpdateStatus("Checking MD5 of " & StrRemoteInstalledFilename)

                        StrRemoteMD5Checksum = HTTPFileMD5ChecksumCheck(StrNewURL)

                        StrLocalMD5Checksum = FileMD5Checksum(StrLocalInstalledFilename)

                        If Len(StrRemoteMD5Checksum) = 32 And Len(StrLocalMD5Checksum) = 32 Then
                            If StrLocalMD5Checksum = StrRemoteMD5Checksum Then
                                WriteLineToLogFile(StrRemoteInstalledFilename & " is up to date, no need to update")
                            Else
                                WriteLineToLogFile("Local=" & StrLocalMD5Checksum & vbNewLine & "Remote=" & StrRemoteMD5Checksum)

                                BolModuleUpdate = True
                            End If
                        Else
                            WriteLineToLogFile("Not able to compute MD5 accurately of " & StrRemoteInstalledFilename)

                            UpdateStatus("Checking version of " & StrRemoteInstalledFilename)


                            StrVersionDateSizeArray = HTTPVersionCheck(StrNewURL)

                            If Not (StrVersionDateSizeArray(0) = "") And Not (StrVersionDateSizeArray(0) = "0.0.0.0") Then
                                If FileVersion(StrLocalInstalledFilename) = StrVersionDateSizeArray(0) Then
                                    WriteLineToLogFile(StrRemoteInstalledFilename & " is up to date, no need to update")
                                Else
                                    WriteLineToLogFile("Local=" & FileVersion(StrLocalInstalledFilename) & vbNewLine & "Remote=" & StrVersionDateSizeArray(0))
                                    BolModuleUpdate = True
                                End If
                            Else
                                WriteLineToLogFile("Not able to determine file version of " & StrRemoteInstalledFilename)

                                UpdateStatus("Checking date and size of " & StrRemoteInstalledFilename)

                                ' Date and size must both match. A date mismatch is also accepted
                                ' when TestDSTBug judges the two dates equivalent.
                                If (FileDate(StrLocalInstalledFilename) = StrVersionDateSizeArray(1) Or TestDSTBug(FileDate(StrLocalInstalledFilename), StrVersionDateSizeArray(1)) = True) And FileSize(StrLocalInstalledFilename) = StrVersionDateSizeArray(2) Then
                                    WriteLineToLogFile(StrRemoteInstalledFilename & " is up to date, no need to update")
                                Else
                                    BolModuleUpdate = True
                                End If
                            End If
                        End If
                    End If
                Else
                    ' A missing local file is always fetched.
                    BolModuleUpdate = True
                    WriteLineToLogFile(StrLocalInstalledFilename & " doesn't exist")
                End If

                If BolModuleUpdate = True Then
                    ' Any local path containing "rapier.exe", in any case, is not overwritten now.
                    ' SetUpdateRAPIEREXEFile records it, and UpdateVersion replaces it after all
                    ' other files.
                    If InStr(LCase(StrLocalInstalledFilename), "rapier.exe") <> 0 Then
                        UpdateStatus("Setting RAPIER.exe for update")

                        Call SetUpdateRAPIEREXEFile(StrNewURL, StrLocalInstalledFilename)
                    Else
                        UpdateStatus("Updating " & StrRemoteInstalledFilename)

                        Call UpdateFile(StrNewURL, StrLocalInstalledFilename)
                    End If
                End If
            Else
                Call UpdateFromURL(StrNewURL)
            End If

        Next StrTFN
    End Sub

    ''' <summary>
    ''' Removes local files and folders that are absent from the current-version server, walking the
    ''' local listing recursively. Each entry is {full path, kind}. Paths containing "\results" or
    ''' "\rapier.pdb" are never touched.
    ''' </summary>
    Public Sub DeleteExtraLocalFiles(ByVal StrDirectoryPath)
        Dim BolIsDirectoryLocal As Boolean
        Dim BolIsFileLocal As Boolean
        Dim BolIsDirectory As Boolean
        Dim BolIsFile As Boolean
        Dim StrFilesFolders()() As String
        Dim StrTFN() As String
        Dim StrFQTFN As String
        Dim StrFTFN As String
        Dim StrURLFTFN As String

        StrFilesFolders = DirectoryListing(StrDirectoryPath)

        For Each StrTFN In StrFilesFolders
            If InStr(LCase(StrTFN(0)), "\results") = 0 And InStr(LCase(StrTFN(0)), "\rapier.pdb") = 0 Then
                StrFQTFN = StrTFN(0)
                ' The URL is built by removing the StrRAPIERDirectory prefix, turning backslashes
                ' into slashes, and encoding only spaces. With directory "C:\R", "C:\R\tools\a
                ' b.txt" becomes the current-version URL & "/tools/a%20b.txt".
                StrURLFTFN = Microsoft.VisualBasic.Mid(StrFQTFN, Len(StrRAPIERDirectory) + 1, Len(StrFQTFN))
                StrFTFN = StrURLFTFN
                UpdateStatus("Checking for extra " & StrFTFN)
                StrURLFTFN = StrCurrentVersionURL & Replace(StrURLFTFN, "\", "/")

                If InStr(StrURLFTFN, " ") <> 0 Then
                    StrURLFTFN = Replace(StrURLFTFN, " ", "%20")
                End If

                If StrTFN(1) = "file" Then
                    BolIsFileLocal = FileExists(StrFQTFN)
                    BolIsFile = HTTPFileExists(StrURLFTFN)

                    If BolIsFileLocal = True And BolIsFile = False Then
                        UpdateStatus("Removing extra " & StrFTFN)
                        FileDelete(StrFQTFN)
                    End If
                Else
                    BolIsDirectoryLocal = DirectoryExists(StrFQTFN)
                    BolIsDirectory = HTTPDirectoryExists(StrURLFTFN)

                    ' A folder missing on the server is removed whole. A folder that exists on the
                    ' server is recursed into, so its contents are compared too.
                    If DirectoryExists(StrFQTFN) = True And HTTPDirectoryExists(StrURLFTFN) = False Then
                        UpdateStatus("Removing extra " & StrFTFN)
                        DirectoryRemove(StrFQTFN)
                    Else
                        Call DeleteExtraLocalFiles(StrFQTFN)
                    End If
                End If
            End If
        Next StrTFN
    End Sub

    ''' <summary>
    ''' Runs the update only when the whole-directory SHA1 values differ. Order matters: changed
    ''' files are fetched first, extra files are deleted next, and RAPIER.exe is replaced last when
    ''' flagged. The list is then cleared before ImportModules so items are not duplicated. The
    ''' completion message appears in both cases.
    ''' </summary>
    Public Sub UpdateVersion()
        Dim StrLocalChecksum As String
        Dim StrRemoteChecksum As String


        InterfaceChange("Disable", False)

        ToolStripProgressBar1.Visible = False

        StrLocalChecksum = DirectorySHA1Checksum(StrRAPIERDirectory)
        StrRemoteChecksum = HTTPDirectorySHA1ChecksumCheck("\")

        If StrLocalChecksum <> StrRemoteChecksum Then
            Call UpdateFromURL(StrCurrentVersionURL)

            Call DeleteExtraLocalFiles(StrRAPIERDirectory)

            If BolUpdateRAPIEREXENeeded = True Then
                UpdateStatus("Updating RAPIER.exe and restarting...")

                Call UpdateRAPIEREXEFile()
            End If

            UpdateStatus("Re-importing modules")

            ' Clearing first matters because ImportModules only adds items, and the selection
            ' routines address items by their ArrModules position.
            LVModules.Items.Clear()

            Call ImportModules()
        Else
            UpdateStatus("All files current, no updated needed")
        End If

        UpdateStatus("Update Complete")

        MsgBox("RAPIER is now complete and up to date")

        UpdateStatus("")

        InterfaceChange("Enable", False)

        ToolStripProgressBar1.Visible = True
    End Sub

    ''' <summary>
    ''' Stores the download source and local target in shared fields. If it is called more than once
    ''' during a walk, the last call wins.
    ''' </summary>
    Public Sub SetUpdateRAPIEREXEFile(ByVal StrRemoteURL As String, ByVal StrLocalFile As String)
        BolUpdateRAPIEREXENeeded = True

        StrRAPIEREXERemoteURL = StrRemoteURL
        StrRAPIEREXELocalFile = StrLocalFile
    End Sub

    Private Sub LVModules_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LVModules.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Runs the main-form fade-out whenever the form closes.
    ''' </summary>
    Private Sub FrmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Call DisplayMainScreen(False, FrmMainAccess)
    End Sub

    'Determines whether a path resolves to a location inside the given directory
    Private Function IsPathInsideDirectory(ByVal StrPath As String, ByVal StrDirectory As String) As Boolean
        Try
            ' GetFullPath resolves relative parts and ".." segments before comparing. The base
            ' gets exactly one trailing separator, so "C:\R" accepts "C:\R\x" but not "C:\R2\x",
            ' and the comparison ignores case. An empty directory means "\", the root of the
            ' current drive. Any exception returns False, so the caller skips the entry.
            Dim StrBase As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(StrDirectory), "\", StrDirectory)).TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
            Dim StrFull As String = System.IO.Path.GetFullPath(StrPath)
            Return StrFull.StartsWith(StrBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    'Wraps a value in quotes so it is passed as a single command line argument
    Friend Shared Function QuoteArgument(ByVal StrArgument As String) As String
        ' Follows the usual Windows command-line rules: backslashes before a quote are doubled and
        ' the quote is escaped, and trailing backslashes are doubled because the closing quote
        ' follows them. For example, a"b becomes "a\"b", a\"b becomes "a\\\"b", a\ becomes "a\\",
        ' and Nothing becomes "".
        If StrArgument Is Nothing Then StrArgument = ""
        StrArgument = Regex.Replace(StrArgument, "(\\*)""", "$1$1\""")
        StrArgument = Regex.Replace(StrArgument, "(\\+)$", "$1$1")
        Return """" & StrArgument & """"
    End Function
End Class
End Namespace
