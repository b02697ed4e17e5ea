Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices

''' <summary>The jobs of RAPIER, each done through FrmMain and Module Main as a user does it.</summary>
Public Class JobTests

    <Fact>
    Public Sub Start_ListsEachModuleAndMarksOneWithMissingRequiredFiles()
        Dim Install As New TestInstall
        Install.AddModule("Alpha", "Fast")
        ' Beta's module lines name tool.bin as a required file that the install never creates.
        Install.AddModule("Beta", "echo", "Name=Beta", "Script=run.sh", "Speed=Slow", "Description=Needs a tool", "RequiredFiles=tool.bin")

        UserSession.Run(
            Sub(User)
                Dim Main As FrmMain = User.StartMainForm()
                ' Each item reads name, hyphen, description; a module missing a required file gets
                ' the marker appended.
                Assert.Equal({"Alpha-Alpha module", "Beta-Needs a tool !!!MISSING REQUIRED FILES!!!"}, ItemTexts(Main))
            End Sub)

        Assert.Contains(" started", Install.Log())
    End Sub

    <Fact>
    Public Sub Start_WithoutModulesFolder_ShowsNoModulesFound()
        Dim Install As New TestInstall

        ' With no module added there is no modules folder, and the list holds only the placeholder
        ' item.
        UserSession.Run(Sub(User) Assert.Equal({"No Modules Found"}, ItemTexts(User.StartMainForm())))
    End Sub

    <Theory>
    <InlineData("SelectFastScanToolStripMenuItem", "TFF")>
    <InlineData("SelectSlowScanToolStripMenuItem", "TFT")>
    <InlineData("SelectAllScanToolStripMenuItem", "TTT")>
    <InlineData("ClearSelectionsToolStripMenuItem", "FFF")>
    Public Sub Selection_FromTheMenu(ByVal StrControl As String, ByVal StrExpected As String)
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        Install.AddModule("Rare", "Other")
        Install.AddModule("Thorough", "Slow")
        ReadCommandLine({"/select:Slow", "/modules:Rare"})

        UserSession.Run(
            Sub(User)
                Dim Main As FrmMain = User.StartMainForm()
                ' The menu items are each tried from the same starting pattern, all three ticked.
                Assert.Equal("TTT", CheckedPattern(Main))

                ' The menu items are reached through the underscore-prefixed fields that back VB
                ' WithEvents members, since the test only has the control's name.
                Dim Control As Object = GetType(FrmMain).GetField("_" & StrControl, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Main)
                CType(Control, MenuItem).PerformClick()
                Assert.Equal(StrExpected, CheckedPattern(Main))
            End Sub)
    End Sub

    <Fact>
    Public Sub Run_RunsTickedModulesAndZipsTheirOutput()
        Dim Install As New TestInstall
        ' The script writes its first argument, which the test expects to be the module's run
        ' folder.
        Install.AddModule("Quick", "Fast", "echo quick > quick.txt; echo ""$1"" > argument.txt")
        ' The one-second sleep makes the logged run time 1 or 2 seconds, as the pattern checked
        ' later allows.
        Install.AddModule("Thorough", "Slow", "sleep 1; echo thorough > thorough.txt")
        Install.AddModule("Rare", "Other", "echo rare > rare.txt")
        ' Points mono's event log at a folder in the install, so the Application entry written by
        ' the run can be read back below.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & Path.Combine(Install.Folder, "eventlog"))
        ' As the menu case shows, Slow ticks the Fast and Slow modules, so Quick and Thorough run
        ' and Rare does not.
        ReadCommandLine({"/select:Slow", "/description:Weekly check"})

        Dim User As UserSession = UserSession.Run(Sub(Session) Session.StartMainForm().BtnRun.PerformClick())

        Assert.StartsWith("RAPIER Run Complete: All Modules have finished running", User.DialogsText())
        Assert.Equal("quick", File.ReadAllText(Path.Combine(Install.RunFolder, "Quick", "quick.txt")).Trim())
        Assert.Equal(Path.Combine(Install.RunFolder, "Quick"), File.ReadAllText(Path.Combine(Install.RunFolder, "Quick", "argument.txt")).Trim())
        Assert.False(Directory.Exists(Path.Combine(Install.RunFolder, "Rare")))
        Assert.Matches("Module Thorough took [12] seconds to execute", Install.Log())
        ' StrRAPIERZipFile is held with backslashes; they are turned into this platform's
        ' separator before opening.
        Using Zip As ZipArchive = ZipFile.OpenRead(StrRAPIERZipFile.Replace("\"c, Path.DirectorySeparatorChar))
            ' Entry names are compared with "/" and sorted ordinally, so the log is expected next
            ' to the modules' output files.
            Assert.Equal({"Quick/argument.txt", "Quick/quick.txt", "RAPIER.log", "Thorough/thorough.txt"},
                         Zip.Entries.Select(Function(E) E.FullName.Replace("\"c, "/"c)).OrderBy(Function(N) N, StringComparer.Ordinal).ToArray())
        End Using
        Using AppLog As New EventLog("Application")
            ' The run's description is checked in the newest entry of the Application log.
            Assert.StartsWith("RAPIER Run: Weekly check", AppLog.Entries(AppLog.Entries.Count - 1).Message)
        End Using
    End Sub

    <Theory>
    <InlineData("", False, "No Modules Selected: No Modules were selected.")>
    <InlineData("All", True, "No RAPIER Description provided: No RAPIER Description was provided.")>
    Public Sub Run_RefusesWithoutModulesOrRequiredDescription(ByVal StrSelect As String, ByVal BolRequired As Boolean, ByVal StrMessage As String)
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        ' The run settings are set directly, without a command line.
        StrSelectMode = StrSelect
        BolRAPIERRunDescriptionRequired = BolRequired

        Dim User As UserSession = UserSession.Run(Sub(Session) Session.StartMainForm().BtnRun.PerformClick())

        Assert.StartsWith(StrMessage, User.DialogsText())
        ' No run folder for Quick shows that no module started.
        Assert.False(Directory.Exists(Path.Combine(Install.RunFolder, "Quick")))
    End Sub

    <Fact>
    Public Sub Cancel_StopsAfterTheCurrentModule()
        Dim Install As New TestInstall
        ' The two-second sleep keeps First running while OnTick sees its status and presses
        ' Cancel; First still finishes, Second never starts, and no zip is made.
        Install.AddModule("First", "Fast", "sleep 2; echo first > first.txt")
        Install.AddModule("Second", "Fast")
        StrSelectMode = "Fast"

        Dim User As UserSession = UserSession.Run(
            Sub(Session)
                Dim Main As FrmMain = Session.StartMainForm()
                Session.OnTick = Sub()
                                     If Main.ToolStripStatusLabel1.Text = "Running First" Then Main.BtnCancel.PerformClick()
                                 End Sub
                Main.BtnRun.PerformClick()
            End Sub)

        Assert.Contains(": RAPIER has been canceled", User.DialogsText())
        Assert.True(File.Exists(Path.Combine(Install.RunFolder, "First", "first.txt")))
        Assert.False(Directory.Exists(Path.Combine(Install.RunFolder, "Second")))
        Assert.False(File.Exists(StrRAPIERZipFile))
    End Sub

    <Fact>
    Public Sub Options_ChangeWhatTheNextRunDoes()
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        Dim StrOtherModules As String = Path.Combine(Install.Folder, "OtherModules")
        Directory.CreateDirectory(Path.Combine(StrOtherModules, "Nice"))
        ' A second module folder whose only module, Nice, is Fast; its script writes the output of
        ' nice, the niceness it runs at.
        File.WriteAllLines(Path.Combine(StrOtherModules, "Nice", "module.ini"), {"Name=Nice", "Script=nice.sh", "Speed=Fast", "Description=Niceness"})
        File.WriteAllText(Path.Combine(StrOtherModules, "Nice", "nice.sh"), "sleep 1; nice > nice.txt" & vbLf)
        Dim StrOtherResults As String = Path.Combine(Install.Folder, "OtherResults")
        Dim StrZip As String = Path.Combine(Install.Folder, "chosen.zip")
        Dim StrShown As String = ""
        Dim StrShownZip As String = ""

        UserSession.Run(
            Sub(Session)
                Dim Main As FrmMain = Session.StartMainForm()
                SetOptions(Session, Main, Sub(Options)
                                              Options.TbModuleDirectory.Text = StrOtherModules
                                              Options.TbResultsDirectory.Text = StrOtherResults
                                              Options.cbProcessPriority.Text = "Idle"
                                          End Sub)
                ' The list is reloaded from the new module folder as soon as the dialog is closed
                ' with OK.
                Assert.Equal({"Nice-Niceness"}, ItemTexts(Main))
                'Opened again: the zip follows the results folder; then a zip name of the user's own
                SetOptions(Session, Main, Sub(Options)
                                              ' The second opening reads the fields before
                                              ' changing the zip name, to see what the dialog
                                              ' shows.
                                              StrShown = Options.TbResultsDirectory.Text
                                              StrShownZip = Options.TbZipFilename.Text
                                              Options.TbZipFilename.Text = StrZip
                                          End Sub)
                Main.SelectFastScan()
                Main.BtnRun.PerformClick()
            End Sub)

        Assert.Equal(StrOtherResults, StrShown)
        Assert.StartsWith(StrOtherResults & "\", StrShownZip)
        ' Idle priority is expected to run the module at niceness 19.
        Assert.Equal("19", File.ReadAllText(Path.Combine(Install.RunFolder, "Nice", "nice.txt")).Trim())
        ' The run folder lies under the chosen results folder, in a folder named after the
        ' machine.
        Assert.StartsWith(Path.Combine(StrOtherResults, Environment.MachineName), Install.RunFolder)
        Assert.True(File.Exists(StrZip))
    End Sub

    <Fact>
    Public Sub Options_AutoZipOff_TheNextRunMakesNoZip()
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        StrSelectMode = "Fast"

        UserSession.Run(
            Sub(Session)
                Dim Main As FrmMain = Session.StartMainForm()
                SetOptions(Session, Main, Sub(Options) Options.CbAutoZipResults.Checked = False)
                Main.BtnRun.PerformClick()
            End Sub)

        ' Quick's default script writes out.txt, so the module did run even though no zip was
        ' made.
        Assert.True(File.Exists(Path.Combine(Install.RunFolder, "Quick", "out.txt")))
        Assert.False(File.Exists(StrRAPIERZipFile))
        Assert.Contains("Auto-Zip is off", Install.Log())
    End Sub

    <Fact>
    Public Sub Forensic_SnapshotsAndReportGoIntoTheZip()
        Dim Install As New TestInstall
        ' $0 is the script's own path, so dropped.txt appears in the module's folder under
        ' Modules, where the forensic snapshots see it as added.
        Install.AddModule("Dropper", "Fast", "sleep 1; echo dropped > ""$(dirname ""$0"")/dropped.txt""")
        StrSelectMode = "Fast"
        Dim BolCancelShown As Boolean = False

        UserSession.Run(
            Sub(Session)
                Dim Main As FrmMain = Session.StartMainForm()
                SetOptions(Session, Main, Sub(Options) Options.CbForensicIntegrityCheck.Checked = True)
                Session.OnTick = Sub()
                                     ' Records, while Dropper runs, whether Cancel is visible and
                                     ' enabled and Run is disabled.
                                     If Main.ToolStripStatusLabel1.Text = "Running Dropper" Then BolCancelShown = Main.BtnCancel.Visible And Main.BtnCancel.Enabled And Not Main.BtnRun.Enabled
                                 End Sub
                Main.BtnRun.PerformClick()
            End Sub)

        Assert.True(BolCancelShown)

        Dim StrReport As String = File.ReadAllText(Path.Combine(Install.RunFolder, "ForensicIntegrity", "Report.txt"))
        ' The report names the added file with its full path, followed by a tab.
        Assert.Contains("Added: " & Path.Combine(Install.Folder, "Modules", "Dropper", "dropped.txt") & vbTab, StrReport)
        ' Nothing under the run folder itself is reported, though the run writes its output there.
        Assert.DoesNotContain(Install.RunFolder, StrReport)
        Using Zip As ZipArchive = ZipFile.OpenRead(StrRAPIERZipFile.Replace("\"c, Path.DirectorySeparatorChar))
            ' Exactly three zip entries are expected under ForensicIntegrity/.
            Assert.Equal(3, Zip.Entries.Where(Function(E) E.FullName.Replace("\"c, "/"c).StartsWith("ForensicIntegrity/")).Count())
        End Using
    End Sub

    <Fact>
    Public Sub SilentRun_RunsTheSelectionZipsAndExitsWithZero()
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        Install.AddModule("Thorough", "Slow")

        ' Started as a process of its own; /nogui runs the selection without the main form and
        ' must exit within 60 s.
        Using ProcRAPIER As Process = StartRAPIERProcess(Install, "/nogui /noonlinecheck /select:Fast /description:Silent")
            Assert.True(ProcRAPIER.WaitForExit(60000))
            Assert.Equal(0, ProcRAPIER.ExitCode)
        End Using

        ' Exactly one zip must be in Results; Single throws on none or more.
        Dim StrZips() As String = Directory.GetFiles(Path.Combine(Install.Folder, "Results"), "*.zip")
        Using Zip As ZipArchive = ZipFile.OpenRead(StrZips.Single())
            Assert.Contains("Quick/out.txt", Zip.Entries.Select(Function(E) E.FullName.Replace("\"c, "/"c)))
            Assert.DoesNotContain("Thorough/out.txt", Zip.Entries.Select(Function(E) E.FullName.Replace("\"c, "/"c)))
        End Using
    End Sub

    <Fact>
    Public Sub Exit_FromTheFileMenuEndsTheProgramWithExitCodeZero()
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")

        Using ProcRAPIER As Process = StartRAPIERProcess(Install, "/noonlinecheck")
            Dim StrLog As String = ""
            ' Polls up to 300 times, 100 ms apart (30 s), for the log line that shows the form is
            ' up before touching the display.
            For IntWait As Integer = 1 To 300
                StrLog = Directory.GetFiles(Install.Folder, "RAPIER.log", SearchOption.AllDirectories).SingleOrDefault()
                If StrLog IsNot Nothing AndAlso File.ReadAllText(StrLog).Contains("RAPIER GUI Loaded Successfully") Then Exit For
                Threading.Thread.Sleep(100)
            Next

            'File is the first title of the menu bar, its menu opens at the window's left edge, Exit is its last item
            Dim StrWindow As String = Xdotool("search --name ^RAPIER$").Split(ControlChars.Lf)(0)
            Dim IntWindowX As Integer = Geometry(StrWindow)("X")
            Dim StrMenu As String = Nothing
            For IntTry As Integer = 1 To 40
                ' Clicks the File title at 15,10 on tries 1, 9, 17, 25 and 33, i.e. every 2 s of
                ' the 10 s of polling.
                If IntTry Mod 8 = 1 Then Xdotool("mousemove --window " & StrWindow & " 15 10 click 1")
                Threading.Thread.Sleep(250)
                ' Only a visible popup whose left edge equals the window's is taken as the File
                ' menu.
                StrMenu = Xdotool("search --onlyvisible --name ""^Menu PopUp$""").Split(ControlChars.Lf).FirstOrDefault(Function(W) W <> "" AndAlso Geometry(W)("X") = IntWindowX)
                If StrMenu IsNot Nothing Then Exit For
            Next
            ' Clicks 12 pixels above the popup's bottom edge, on its last item.
            Xdotool("mousemove --window " & StrMenu & " 20 " & CStr(Geometry(StrMenu)("HEIGHT") - 12) & " click 1")

            ' A program that does not exit within 30 s is killed, so the test fails on the exit
            ' code instead of hanging.
            If Not ProcRAPIER.WaitForExit(30000) Then
                ProcRAPIER.Kill()
                ProcRAPIER.WaitForExit()
            End If
            Assert.Equal(0, ProcRAPIER.ExitCode)
            Assert.Contains("Exiting RAPIER with exit code 0", File.ReadAllText(StrLog))
        End Using
    End Sub

    <Fact>
    Public Sub OpenResultsDirectory_AsksTheDesktopToOpenTheResultsFolder()
        Dim Install As New TestInstall
        Dim StrBin As String = Path.Combine(Install.Folder, "desktop")
        Directory.CreateDirectory(StrBin)
        ' A fake xdg-open that writes its first argument to opened.txt; put first on PATH below,
        ' it is found ahead of any real one.
        File.WriteAllText(Path.Combine(StrBin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & Path.Combine(StrBin, "opened.txt") & """" & vbLf)
        ' The script must be executable to be started as a command.
        Process.Start("chmod", "+x """ & Path.Combine(StrBin, "xdg-open") & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", StrBin & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))

        UserSession.Run(Sub(Session) Session.StartMainForm().OpenResultsDirectoryToolStripMenuItem.PerformClick())

        Dim StrOpened As String = Path.Combine(StrBin, "opened.txt")
        ' The open happens in another process, so the file is awaited for up to 5 s.
        For IntWait As Integer = 1 To 50
            If File.Exists(StrOpened) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(Path.Combine(Install.Folder, "Results"), File.ReadAllText(StrOpened).Trim())
    End Sub

    <Fact>
    Public Sub HelpContents_WithoutTheHelpFile_ShowsItsMessage()
        Dim Install As New TestInstall

        Dim User As UserSession = UserSession.Run(Sub(Session) Session.StartMainForm().ContentsToolStripMenuItem.PerformClick())

        ' The message names the tools folder with a backslash after StrRAPIERDirectory.
        Assert.Contains("RAPIER.chm not found in " & StrRAPIERDirectory & "\tools", User.DialogsText())
    End Sub

    <Fact>
    Public Sub About_ShowsProductAndVersion()
        Dim Install As New TestInstall
        Dim StrShown As String = ""

        UserSession.Run(
            Sub(Session)
                Dim Main As FrmMain = Session.StartMainForm()
                Session.OnTick = Sub()
                                     ' Each visible About box is read and then closed with OK,
                                     ' letting the menu click return.
                                     For Each About As AboutBox In Application.OpenForms.OfType(Of AboutBox).Where(Function(F) F.Visible).ToList()
                                         StrShown = About.LblProduct.Text & " " & About.LblVersion.Text
                                         About.OK_Button.PerformClick()
                                     Next
                                 End Sub
                Main.AboutToolStripMenuItem.PerformClick()
            End Sub)

        ' Product label and version label joined by one space.
        Assert.Equal("RAPIER Version 1.0.0", StrShown)
    End Sub

    <Fact>
    Public Sub ConfigureModule_ClickOnTheIconOfATickedModuleRunsItsConfiguration()
        Dim Install As New TestInstall
        ' AddModule returns the module's folder, where configure.sh is written.
        Dim StrFolder As String = Install.AddModule("Tunable", "echo", "Name=Tunable", "Script=run.sh", "Speed=Fast", "Description=Has settings", "Config=configure.sh")
        File.WriteAllText(Path.Combine(StrFolder, "configure.sh"), "echo configured > configured.txt" & vbLf)

        UserSession.Run(
            Sub(Session)
                Dim Main As FrmMain = Session.StartMainForm()
                Dim Item As ListViewItem = Main.LVModules.Items(0)
                ' The item must be ticked as well as selected for its icon click to run the
                ' configuration.
                Item.Checked = True
                Item.Selected = True
                ' Marks the main form active and sets the cursor 30 px into the list, as a real
                ' click there would.
                MakeActiveWindow(Main)
                Cursor.Position = New Drawing.Point(Main.Left + Main.LVModules.Left + 30, Main.Top + 100)
                ' The handler is private, so it is called by reflection with a left click at 30,10
                ' in the list, on the first item's icon.
                GetType(FrmMain).GetMethod("LVModules_MouseUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
                    .Invoke(Main, {Main.LVModules, New MouseEventArgs(MouseButtons.Left, 1, 30, 10, 0)})
                ' Clears the active window again, so no later test finds the main form marked
                ' active.
                MakeActiveWindow(Nothing)
            End Sub)

        Assert.True(File.Exists(Path.Combine(StrFolder, "configured.txt")))
    End Sub

    'File > Options, fill in the dialog, OK
    Private Shared Sub SetOptions(ByVal Session As UserSession, ByVal Main As FrmMain, ByVal Fill As Action(Of FrmOptions))
        ' Fills and confirms each visible Options dialog on the next tick after the menu opens it.
        Session.OnTick = Sub()
                             For Each Options As FrmOptions In Application.OpenForms.OfType(Of FrmOptions).Where(Function(F) F.Visible).ToList()
                                 Fill(Options)
                                 Options.OK_Button.PerformClick()
                             Next
                         End Sub
        Main.OptionsToolStripMenuItem.PerformClick()
        ' Cleared once the click returns, so the handler cannot fill a later dialog.
        Session.OnTick = Nothing
    End Sub

    Private Shared Function ItemTexts(ByVal Main As FrmMain) As String()
        Return Main.LVModules.Items.Cast(Of ListViewItem).Select(Function(I) I.Text).ToArray()
    End Function

    Private Shared Function CheckedPattern(ByVal Main As FrmMain) As String
        ' One letter per item in list order, e.g. Quick ticked and Rare, Thorough unticked give
        ' "TFF".
        Return String.Concat(Main.LVModules.Items.Cast(Of ListViewItem).Select(Function(I) If(I.Checked, "T", "F")))
    End Function

    'Puts the built program into the install and starts it as a program of its own
    Private Shared Function StartRAPIERProcess(ByVal Install As TestInstall, ByVal StrArguments As String) As Process
        For Each StrFile As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            ' Copies RAPIER.exe, the files whose names start with it, and the System.* assemblies
            ' beside it.
            If Path.GetFileName(StrFile).StartsWith("RAPIER.exe") Or Path.GetFileName(StrFile).StartsWith("System.") Then
                File.Copy(StrFile, Path.Combine(Install.Folder, Path.GetFileName(StrFile)))
            End If
        Next

        Dim StrExe As String = Path.Combine(Install.Folder, "RAPIER.exe")
        ' The Mono.Runtime type exists only under mono, so there the exe is started through mono.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            Return Process.Start(New ProcessStartInfo("mono", """" & StrExe & """ " & StrArguments) With {.UseShellExecute = False})
        End If
        Return Process.Start(New ProcessStartInfo(StrExe, StrArguments) With {.UseShellExecute = False})
    End Function

    Private Shared Function Geometry(ByVal StrWindow As String) As Dictionary(Of String, Integer)
        ' getwindowgeometry --shell prints KEY=value lines; Val reads the leading number of each
        ' value.
        Return Xdotool("getwindowgeometry --shell " & StrWindow).Split(ControlChars.Lf).Where(Function(L) L.Contains("=")) _
            .ToDictionary(Function(L) L.Split("="c)(0), Function(L) CInt(Val(L.Split("="c)(1))))
    End Function

    'The user's mouse on the X display
    Private Shared Function Xdotool(ByVal StrArguments As String) As String
        Using ProcXdotool As Process = Process.Start(New ProcessStartInfo("xdotool", StrArguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim StrOutput As String = ProcXdotool.StandardOutput.ReadToEnd()
            ProcXdotool.WaitForExit()
            Return StrOutput.Trim()
        End Using
    End Function

    'Without a window manager nothing marks a window active; this does what one would (Nothing: none active)
    Private Shared Sub MakeActiveWindow(ByVal Window As Form)
        Dim Display As IntPtr = XOpenDisplay(IntPtr.Zero)
        If Window Is Nothing Then
            XDeleteProperty(Display, XDefaultRootWindow(Display), XInternAtom(Display, "_NET_ACTIVE_WINDOW", False))
        Else
            ' Sets _NET_ACTIVE_WINDOW on the root window to the form's handle: type 33 is the X11
            ' predefined WINDOW atom, 32-bit format, mode 0 replaces any old value, one item.
            XChangeProperty(Display, XDefaultRootWindow(Display), XInternAtom(Display, "_NET_ACTIVE_WINDOW", False), New IntPtr(33), 32, 0, Window.Handle, 1)
        End If
        ' Sends the request to the X server before the display is closed.
        XFlush(Display)
        XCloseDisplay(Display)
    End Sub

    ''' <summary>
    ''' Xlib calls the active-window helper needs; libX11.so.6 must be on the test machine.
    ''' </summary>
    <DllImport("libX11.so.6")> Private Shared Function XOpenDisplay(ByVal Name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XCloseDisplay(ByVal Display As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XDefaultRootWindow(ByVal Display As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XInternAtom(ByVal Display As IntPtr, ByVal Name As String, ByVal OnlyIfExists As Boolean) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XChangeProperty(ByVal Display As IntPtr, ByVal Window As IntPtr, ByVal Atom As IntPtr, ByVal Type As IntPtr, ByVal Format As Integer, ByVal Mode As Integer, ByRef Data As IntPtr, ByVal Count As Integer) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XDeleteProperty(ByVal Display As IntPtr, ByVal Window As IntPtr, ByVal Atom As IntPtr) As Integer
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XFlush(ByVal Display As IntPtr) As Integer
    End Function
End Class
