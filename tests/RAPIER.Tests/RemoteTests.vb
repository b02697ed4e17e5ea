Imports System.IO

''' <summary>The remote run: the dialog, the package that RemoteExec (the stand-in) runs, and the remote command line.</summary>
Public Class RemoteTests

    ''' <summary>
    ''' Drives a whole remote run from the main form. Two modules exist but only the Fast one is
    ''' selected. Its output alone must reach the retained-results folder, and the log must record
    ''' the password's length while never holding the password itself.
    ''' </summary>
    <Fact>
    Public Sub RemoteRun_RunsTheTickedModuleRemotelyRetainsItsResultsAndLogsNoPassword()
        ' NewRemoteInstall copies RemoteExec.exe into the install's tools folder, sets
        ' REMOTEEXEC_ROOT and clears the remote globals left by earlier tests.
        Dim Install As TestInstall = NewRemoteInstall()
        Install.AddModule("Quick", "Fast", "echo quick > quick.txt")
        Install.AddModule("Thorough", "Slow", "echo thorough > thorough.txt")
        ' The retain path contains a space, so it has to survive quoting on the way to the remote
        ' side.
        Dim StrRetain As String = Path.Combine(Install.Folder, "retained results")
        ' Quick is the Fast module and Thorough the Slow one, so this selection ticks Quick only.
        StrSelectMode = "Fast"
        StrRAPIERRunDescription = "Remote audit"
        Dim User As UserSession

        'Online, so that the remote side checks the server too
        Using Server As New TestServer(Install)
            ' InstallProgram puts the built RAPIER.exe, with a config aimed at this server, into
            ' both install and release, so the program packaged for the remote side is a working
            ' one.
            Server.InstallProgram()
            BolOnlineCheck = True
            User = UserSession.Run(
                Sub(Session)
                    Dim Main As FrmMain = Session.StartMainForm()
                    ' OnTick runs on every tick, and FillRemoteAuth acts only while the auth
                    ' dialog is visible, so it can be installed before the dialog opens. The
                    ' password given here is 10 characters long, which the log assertion below
                    ' counts.
                    Session.OnTick = Sub() FillRemoteAuth("audited-host", "S3cret pw!", StrRetain)
                    ' With CbRemote ticked, Run takes the remote path, which first opens
                    ' FrmRemoteAuth.
                    Main.CbRemote.Checked = True
                    Main.BtnRun.PerformClick()
                End Sub)
        End Using

        Assert.StartsWith("RAPIER Run Complete: Remote RAPIER Run has completed", User.DialogsText())
        ' \d+ accepts any duration, since the time taken varies from run to run.
        Assert.Matches("Remote RAPIER Run has completed\s+Total Module Execution Time: \d+ seconds", Install.Log())
        Assert.Contains("Remote Password contained 10 characters.", Install.Log())
        Assert.DoesNotContain("S3cret pw!", Install.Log())

        'The remote system's results, copied there by the RAPIER the package ran
        Assert.Equal("quick", File.ReadAllText(Directory.GetFiles(StrRetain, "quick.txt", SearchOption.AllDirectories).Single()).Trim())
        ' No thorough.txt shows that the remote side ran only the modules it was sent.
        Assert.Empty(Directory.GetFiles(StrRetain, "thorough.txt", SearchOption.AllDirectories))
        ' The remote program's own RAPIER.log comes back with the retained results; Single also
        ' fails if more than one run left a log there.
        Dim StrRemoteLog As String = File.ReadAllText(Directory.GetFiles(StrRetain, "RAPIER.log", SearchOption.AllDirectories).Single())
        Assert.Contains("RAPIER Run Description: Remote audit", StrRemoteLog)
        ' NewRemoteInstall reset BolRemoteRunInteractive to False, so the remote program must have
        ' run without its GUI.
        Assert.Contains("RAPIER GUI Disabled", StrRemoteLog)
    End Sub

    ''' <summary>
    ''' The first showing of the auth dialog gets only a password before OK, which must be rejected
    ''' with one error dialog and the dialog shown again. The second showing is canceled, which must
    ''' end the remote run without building the remote executable.
    ''' </summary>
    <Fact>
    Public Sub RemoteAuth_AnEmptyFieldAsksAgainAndCancelStopsTheRemoteRun()
        Dim Install As TestInstall = NewRemoteInstall()
        Install.AddModule("Quick", "Fast")
        StrSelectMode = "Fast"
        ' The tick lambda captures IntShown and counts each visible auth dialog it handles.
        Dim IntShown As Integer = 0

        Dim User As UserSession = UserSession.Run(
            Sub(Session)
                Dim Main As FrmMain = Session.StartMainForm()
                Session.OnTick = Sub()
                                     ' ToList takes a snapshot, because pressing a button can
                                     ' close the form and change Application.OpenForms while it is
                                     ' being walked.
                                     For Each Auth As FrmRemoteAuth In Application.OpenForms.OfType(Of FrmRemoteAuth).Where(Function(F) F.Visible).ToList()
                                         IntShown = IntShown + 1
                                         If IntShown = 1 Then
                                             Auth.TbRemotePassword.Text = "pw"
                                             Auth.OK_Button.PerformClick()
                                         Else
                                             Auth.Cancel_Button.PerformClick()
                                         End If
                                     Next
                                 End Sub
                Main.CbRemote.Checked = True
                Main.BtnRun.PerformClick()
            End Sub)

        ' Exactly two showings: one rejected by validation, one canceled.
        Assert.Equal(2, IntShown)
        ' Assert.Single also proves that canceling shows no dialog of its own.
        Assert.StartsWith("RAPIER Remote Authentication Error: All three fields are required.", Assert.Single(User.Dialogs))
        Assert.Contains("Remote RAPIER Run canceled", Install.Log())
        ' The global path uses backslashes; swapping them for this platform's separator lets
        ' File.Exists look it up here.
        Assert.False(File.Exists(StrRAPIERRemoteEXEFile.Replace("\"c, Path.DirectorySeparatorChar)))
    End Sub

    ''' <summary>
    ''' Round trip. The arguments built for the remote side are split as Windows would split them,
    ''' then read back by ReadCommandLine, and must restore the same settings. The first row packs a
    ''' line break, embedded quotes and trailing backslashes into the description and path, the hard
    ''' cases for Windows quoting.
    ''' </summary>
    <Theory>
    <InlineData(False, True, "Line one" & vbCrLf & "line ""two"" \", "C:\Remote Results\")>
    <InlineData(True, False, "", "")>
    Public Sub RemoteCommandLine_ReadBackOnTheRemoteSideGivesTheSameRun(ByVal BolInteractive As Boolean, ByVal BolRetain As Boolean, ByVal StrDescription As String, ByVal StrRetain As String)
        Dim Install As New TestInstall
        BolRemoteRunInteractive = BolInteractive
        BolRemoteResultsRetain = BolRetain
        StrRemoteResultsPath = StrRetain
        StrRAPIERRunDescription = StrDescription
        ' Tied to BolRetain only so that both values get exercised across the two rows.
        BolForensicIntegrityCheck = BolRetain
        StrProcessPriority = "BelowNormal"
        ' Set so that its absence from the built arguments can be asserted.
        StrRemotePassword = "never sent"

        ' Each entry pairs a module name with its script path; the second name contains a space.
        Dim StrArguments As String = BuildRemoteCommandLineArguments({New String() {"Quick", "x\run.sh"}, New String() {"Thorough check", "y\run.sh"}})

        Assert.DoesNotContain("never sent", StrArguments)
        ' SetStartupValues returns the globals to their start-up defaults, so whatever is seen
        ' after parsing came from the arguments.
        SetStartupValues(Install.Folder)
        ' Cleared by hand so that a True flag or a non-empty path after parsing can only come from
        ' the command line.
        BolRemoteResultsRetain = False
        StrRemoteResultsPath = ""
        ReadCommandLine(SplitWindowsCommandLine(StrArguments))

        Assert.True(BolRemoteRun)
        Assert.Equal(BolInteractive, BolEnableGUI)
        Assert.Equal({"Quick", "Thorough check"}, ArrModulesIncludedList)
        ' A line break in the description comes back as one space, so "Line one" and "line" are
        ' joined by a blank.
        Assert.Equal(StrDescription.Replace(vbCrLf, " "), StrRAPIERRunDescription)
        Assert.Equal(BolRetain, BolRemoteResultsRetain)
        Assert.Equal(StrRetain, StrRemoteResultsPath)
        Assert.Equal(BolRetain, BolForensicIntegrityCheck)
        Assert.Equal("BelowNormal", StrProcessPriority)
        ' After SetStartupValues the online check is on (see the empty-arguments row in
        ' RuleTests), so False here means the built arguments switch it off.
        Assert.False(BolOnlineCheck)
    End Sub

    ''' <summary>
    ''' Puts a script in place of RemoteExec.exe that records its arguments, then counts the "/i"
    ''' lines: none when not interactive, one when ticked.
    ''' </summary>
    <Theory>
    <InlineData(False, 0)>
    <InlineData(True, 1)>
    Public Sub RemoteRun_PassesTheInteractiveSwitchOnlyWhenTicked(ByVal BolInteractive As Boolean, ByVal IntSwitches As Integer)
        Dim Install As TestInstall = NewRemoteInstall()
        Install.AddModule("Quick", "Fast")
        StrSelectMode = "Fast"
        BolRemoteRunInteractive = BolInteractive
        'In place of RemoteExec: a script that writes down its arguments, one a line
        Dim StrTool As String = Path.Combine(Install.Folder, "tools", "RemoteExec.exe")
        ' "$0" is the script's own path, so each argument, one per line, lands in
        ' RemoteExec.exe.args beside it.
        File.WriteAllText(StrTool, "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > ""$0.args""" & vbLf)
        ' Waiting for chmod makes sure the execute bit is set before the run starts the tool.
        Process.Start("chmod", "+x """ & StrTool & """").WaitForExit()

        UserSession.Run(
            Sub(Session)
                Dim Main As FrmMain = Session.StartMainForm()
                Session.OnTick = Sub() FillRemoteAuth("audited-host", "pw", "")
                Main.CbRemote.Checked = True
                Main.BtnRun.PerformClick()
            End Sub)

        ' Comparing whole lines to "/i" keeps the count from matching "/i" inside other arguments.
        Assert.Equal(IntSwitches, File.ReadAllLines(StrTool & ".args").Count(Function(L) L = "/i"))
    End Sub

    'An install with the RemoteExec stand-in in its tools folder and a folder for the remote systems
    Private Shared Function NewRemoteInstall() As TestInstall
        Dim Install As New TestInstall
        ' The tools folder has to exist before File.Copy can write into it.
        Directory.CreateDirectory(Path.Combine(Install.Folder, "tools"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RemoteExec.exe"), Path.Combine(Install.Folder, "tools", "RemoteExec.exe"))
        ' A process-wide variable, so child processes started during the test inherit it.
        Environment.SetEnvironmentVariable("REMOTEEXEC_ROOT", Path.Combine(Install.Folder, "remote systems"))

        ' The remote settings are shared globals, cleared here so that one test's values cannot
        ' leak into the next.
        StrRemoteSystemName = ""
        StrRemoteUserName = ""
        StrRemotePassword = ""
        BolRemoteRunInteractive = False
        BolRemoteResultsRetain = False
        StrRemoteResultsPath = ""
        Return Install
    End Function

    'Fills in the remote dialog, ticks Retain Results and presses OK
    Private Shared Sub FillRemoteAuth(ByVal StrSystem As String, ByVal StrPassword As String, ByVal StrRetain As String)
        ' Does nothing on ticks with no visible auth dialog, which is why it can be assigned as
        ' OnTick before the run begins.
        For Each Auth As FrmRemoteAuth In Application.OpenForms.OfType(Of FrmRemoteAuth).Where(Function(F) F.Visible).ToList()
            Auth.TbRemoteSystemName.Text = StrSystem
            Auth.TbRemotePassword.Text = StrPassword
            ' Retain is always ticked, even when the path given is empty.
            Auth.CbRemoteResultsRetain.Checked = True
            Auth.TbRemoteResultsPath.Text = StrRetain
            Auth.OK_Button.PerformClick()
        Next
    End Sub
End Class
