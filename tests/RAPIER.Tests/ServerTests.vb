Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Xml.Linq

''' <summary>RAPIER with its server: online check, update (by hand, at start, of RAPIER.exe itself), upload and e-mail.</summary>
Public Class ServerTests

    ''' <summary>
    ''' With the server disposed before the form starts, the online check finds nothing, and the
    ''' update and upload menu items stay disabled.
    ''' </summary>
    <Theory>
    <InlineData(True, "Online")>
    <InlineData(False, "Offline")>
    Public Sub Start_OnlineCheck_ShowsTheServersStateAndEnablesUpdateAndUploadOnlyWhenOnline(ByVal BolServerUp As Boolean, ByVal StrExpected As String)
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        Install.AddModule("Thorough", "Slow")
        Using Server As New TestServer(Install)
            If Not BolServerUp Then
                ' Disposing inside the Using takes the server down early; the second Dispose at
                ' End Using then does nothing.
                Server.Dispose()
            End If
            ' Set before StartMainForm, because the form's start is where the check happens.
            BolOnlineCheck = True

            UserSession.Run(
                Sub(User)
                    Dim Main As FrmMain = User.StartMainForm()
                    Assert.Equal(StrExpected, Main.LblConnectionStatus.Text)
                    Assert.Equal(BolServerUp, Main.UpdateVersionToolStripMenuItem.Enabled)
                    Assert.Equal(BolServerUp, Main.UploadResultsToolStripMenuItem.Enabled)
                End Sub)
        End Using
    End Sub

    ''' <summary>
    ''' The release is altered: Quick's script rewritten, Retired dropped, and a "New One" folder
    ''' added with spaces in its names. Thorough gets a stray local-only file. Updating must mirror
    ''' the release while Results survives. The second click must find everything current.
    ''' </summary>
    <Fact>
    Public Sub UpdateVersion_FetchesChangedAndMissingFilesDeletesExtrasAndKeepsResults()
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        Install.AddModule("Thorough", "Slow")
        Install.AddModule("Retired", "Slow")
        Using Server As New TestServer(Install)
            File.WriteAllText(Path.Combine(Server.Release, "Modules", "Quick", "run.sh"), "echo new quick > out.txt" & vbLf)
            Directory.Delete(Path.Combine(Server.Release, "Modules", "Retired"), True)
            Directory.CreateDirectory(Path.Combine(Server.Release, "Modules", "New One", "data"))
            File.WriteAllText(Path.Combine(Server.Release, "Modules", "New One", "data", "list of things.txt"), "a, b")
            File.WriteAllText(Path.Combine(Install.Folder, "Modules", "Thorough", "stray.txt"), "mine")
            Directory.CreateDirectory(Path.Combine(Install.Folder, "Results", "Older"))
            File.WriteAllText(Path.Combine(Install.Folder, "Results", "Older", "keep.txt"), "kept")
            BolOnlineCheck = True

            Dim User As UserSession = UserSession.Run(
                Sub(Session)
                    Dim Main As FrmMain = Session.StartMainForm()
                    Main.UpdateVersionToolStripMenuItem.PerformClick()
                    Main.UpdateVersionToolStripMenuItem.PerformClick()
                End Sub)

            Assert.Equal("echo new quick > out.txt" & vbLf, File.ReadAllText(Path.Combine(Install.Folder, "Modules", "Quick", "run.sh")))
            Assert.Equal("a, b", File.ReadAllText(Path.Combine(Install.Folder, "Modules", "New One", "data", "list of things.txt")))
            Assert.False(Directory.Exists(Path.Combine(Install.Folder, "Modules", "Retired")))
            Assert.False(File.Exists(Path.Combine(Install.Folder, "Modules", "Thorough", "stray.txt")))
            Assert.True(File.Exists(Path.Combine(Install.Folder, "Results", "Older", "keep.txt")))
            ' The server's checksum of the release root equals the local install's, so the two
            ' trees now match.
            Assert.Equal(HTTPDirectorySHA1ChecksumCheck("\"), DirectorySHA1Checksum(StrRAPIERDirectory))
            ' Logged by the second click, which has nothing left to fetch.
            Assert.Contains("All files current, no updated needed", Install.Log())
            ' Both clicks end with the completion dialog, counted by its suffix.
            Assert.Equal(2, User.Dialogs.Where(Function(D) D.EndsWith(": RAPIER is now complete and up to date")).Count())
        End Using
    End Sub

    ''' <summary>
    ''' Runs the real program unattended. checkonly on an outdated install exits 1, a declined
    ''' updateonly exits 1, a current updateonly exits 0, and full goes on running, marked here by
    ''' -1.
    ''' </summary>
    <Theory>
    <InlineData("checkonly", False, 1)>
    <InlineData("updateonly", False, 1)>
    <InlineData("updateonly", True, 0)>
    <InlineData("full", True, -1)>
    Public Sub AutoUpdate_AtStart_ChecksTheVersionAndEndsWithItsExitCode(ByVal StrMode As String, ByVal BolCurrent As Boolean, ByVal IntExpectedExitCode As Integer)
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        Install.AddModule("Thorough", "Slow")
        Using Server As New TestServer(Install)
            ' Done before altering the release, because InstallProgram recopies the release and
            ' would undo the change.
            Server.InstallProgram()
            If Not BolCurrent Then
                ' Makes the release differ from the install, so the version check finds it not
                ' current.
                File.WriteAllText(Path.Combine(Server.Release, "Modules", "Quick", "run.sh"), "echo newer" & vbLf)
            End If

            'Unattended, as these modes are meant to run (only the update offer is a window)
            Using ProcRAPIER As Process = Server.StartProgram("/nogui /autoupdate:" & StrMode)
                If StrMode = "updateonly" And Not BolCurrent Then
                    'The user declines the offered update
                    TestServer.PressKey("New Version Available", "Escape")
                End If
                ' A negative expectation stands for full mode, where the process goes on to a
                ' silent run instead of exiting.
                If IntExpectedExitCode < 0 Then
                    'full carries on to the run
                    Assert.Contains("Running RAPIER silently", Server.WaitForLog("Running RAPIER silently"))
                    Assert.False(ProcRAPIER.HasExited)
                    ' Killed because the silent run would otherwise continue; the WaitForExit
                    ' below then returns.
                    ProcRAPIER.Kill()
                Else
                    ' Allows one minute for the program to finish before the exit code is read.
                    Assert.True(ProcRAPIER.WaitForExit(60000))
                    Assert.Equal(IntExpectedExitCode, ProcRAPIER.ExitCode)
                End If
                ProcRAPIER.WaitForExit()
            End Using

            ' WaitForLog polls the run logs until the expected version message appears.
            Assert.Contains(If(BolCurrent, "Version has been verified current", "Version not current"), Server.WaitForLog(If(BolCurrent, "Version has been verified current", "Version not current")))
            ' In every row the install's Quick script keeps the content AddModule gave it:
            ' checking and declining fetch nothing, and a current install needs nothing.
            Assert.Equal("echo ran > out.txt" & vbLf, File.ReadAllText(Path.Combine(Install.Folder, "Modules", "Quick", "run.sh")))
        End Using
    End Sub

    ''' <summary>
    ''' The release's RAPIER.exe is made to differ and Quick's script is changed. A start with
    ''' "updated" must fetch both, replace the running executable, log the restart with its
    ''' arguments, and exit 0.
    ''' </summary>
    <Fact>
    Public Sub UpdateVersion_SwapsInTheNewRAPIEREXEAndRestartsItWithUpdated()
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        Install.AddModule("Thorough", "Slow")
        Using Server As New TestServer(Install)
            Server.InstallProgram()
            ' FileMode.Append positions the stream at the end, so four extra bytes change the
            ' file's size and checksums.
            Using Appended As New FileStream(Path.Combine(Server.Release, "RAPIER.exe"), FileMode.Append)
                Appended.Write({1, 2, 3, 4}, 0, 4)
            End Using
            File.WriteAllText(Path.Combine(Server.Release, "Modules", "Quick", "run.sh"), "echo newer" & vbLf)

            'A start just after an update that left the install behind the server updates at once
            Using ProcRAPIER As Process = Server.StartProgram("/nogui /autoupdate:checkonly updated")
                Assert.True(ProcRAPIER.WaitForExit(60000))
                Assert.Equal(0, ProcRAPIER.ExitCode)
            End Using

            Dim StrLog As String = Server.WaitForLog("Version has been verified current")
            ' The logged restart quotes each original switch but leaves the bare "updated" word as
            ' it was.
            Assert.Matches("Restarting .*RAPIER\.exe ""/nogui"" ""/autoupdate:checkonly"" updated", StrLog)
            Assert.Equal(File.ReadAllBytes(Path.Combine(Server.Release, "RAPIER.exe")), File.ReadAllBytes(Path.Combine(Install.Folder, "RAPIER.exe")))
            Assert.Equal("echo newer" & vbLf, File.ReadAllText(Path.Combine(Install.Folder, "Modules", "Quick", "run.sh")))
            ' The top-level files of install and release match by name in ordinal order, so
            ' nothing extra is left beside RAPIER.exe.
            Assert.Equal(Server.ReleaseFiles(), Directory.GetFiles(Install.Folder).Select(Function(F) Path.GetFileName(F)).OrderBy(Function(N) N, StringComparer.Ordinal))
        End Using
    End Sub

    ''' <summary>
    ''' ReadCommandLine sets the selection and description as start-up arguments would. After the
    ''' run, the uploaded zip must match the local one byte for byte, and exactly one mail must name
    ''' the recipient, description, zip and module.
    ''' </summary>
    <Fact>
    Public Sub Run_WithAutoUpload_UploadsTheZipAndMailsTheNotice()
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        Install.AddModule("Thorough", "Slow")
        Using Server As New TestServer(Install)
            BolOnlineCheck = True
            ReadCommandLine({"/select:Fast", "/description:Weekly check"})

            UserSession.Run(Sub(Session) Session.StartMainForm().BtnRun.PerformClick())

            ' The global zip path uses backslashes, converted here for this file system.
            Dim StrZipName As String = Path.GetFileName(StrRAPIERZipFile.Replace("\"c, Path.DirectorySeparatorChar))
            Assert.Equal(File.ReadAllBytes(StrRAPIERZipFile.Replace("\"c, Path.DirectorySeparatorChar)), File.ReadAllBytes(Path.Combine(Server.Uploads, StrZipName)))
            Dim StrMail As String = File.ReadAllText(Directory.GetFiles(Server.Mail).Single())
            Assert.Contains("X-Envelope-To: <results@localhost>", StrMail)
            Assert.Contains("Description: Weekly check", StrMail)
            Assert.Contains(StrZipName, StrMail)
            Assert.Contains("Quick", StrMail)
        End Using
    End Sub

    ''' <summary>
    ''' A real zip uploads and sends mail. A .txt file is refused by its extension, a missing file
    ''' is refused by name, and a file named .zip that is not a zip ends in the upload-failed
    ''' message. Only the first row may leave an upload and a mail.
    ''' </summary>
    <Theory>
    <InlineData("results.zip", True, "Upload Results ZIP file: Upload completed successfully in ")>
    <InlineData("results.txt", True, "Error attempting to upload Results ZIP file: The file selected must be of ZIP format to upload.")>
    <InlineData("absent.zip", False, "Error attempting to upload Results ZIP file: File specified (")>
    <InlineData("not-a-zip.zip", True, "Error attempting to upload Results ZIP file: Upload failed.  Please try again.")>
    Public Sub UploadResults_UploadsAChosenZipOrShowsWhyNot(ByVal StrFile As String, ByVal BolCreate As Boolean, ByVal StrMessage As String)
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        Install.AddModule("Thorough", "Slow")
        'The dialog lower-cases the chosen path, which only a case-insensitive file system takes as it was
        Dim StrChosen As String = Path.Combine(Path.GetTempPath(), "rapier-upload-" & Guid.NewGuid().ToString("N"), StrFile)
        Directory.CreateDirectory(Path.GetDirectoryName(StrChosen))
        If StrFile = "results.zip" Then
            ' A zip with one empty entry is enough to be a valid archive.
            Using Zip As Compression.ZipArchive = Compression.ZipFile.Open(StrChosen, Compression.ZipArchiveMode.Create)
                Zip.CreateEntry("RAPIER.log")
            End Using
        ElseIf BolCreate Then
            File.WriteAllText(StrChosen, "plain text")
        End If
        Using Server As New TestServer(Install)
            BolOnlineCheck = True

            Dim User As UserSession = UserSession.Run(
                Sub(Session)
                    Dim Main As FrmMain = Session.StartMainForm()
                    Session.OnTick = Sub()
                                         For Each Upload As FrmUploadResults In Application.OpenForms.OfType(Of FrmUploadResults).Where(Function(F) F.Visible).ToList()
                                             ' Cleared first so that later ticks do not fill the
                                             ' dialog again.
                                             Session.OnTick = Nothing
                                             Upload.TbResultsZIPFile.Text = StrChosen
                                             'After this tick, so that the tick can answer the message box OK brings up
                                             Upload.BeginInvoke(Sub()
                                                                    Upload.OK_Button.PerformClick()
                                                                    ' Closing after the click shuts the dialog whatever
                                                                    ' the outcome, letting the session finish.
                                                                    Upload.Close()
                                                                End Sub)
                                         Next
                                     End Sub
                    Main.UploadResultsToolStripMenuItem.PerformClick()
                End Sub)

            ' StartsWith fits the missing-file row, whose message goes on with the chosen path.
            Assert.StartsWith(StrMessage, User.DialogsText())
            Assert.Equal(StrFile = "results.zip", File.Exists(Path.Combine(Server.Uploads, "results.zip")))
            Assert.Equal(StrFile = "results.zip", Directory.GetFiles(Server.Mail).Length = 1)
        End Using
    End Sub

    ''' <summary>
    ''' A file URL is a file and not a directory, a folder URL is a directory, and a missing encoded
    ''' path is neither. With the server down, both checks return True, so only an answer from the
    ''' server counts as absence.
    ''' </summary>
    <Theory>
    <InlineData("/Modules/Quick/run.sh", True, True, False)>
    <InlineData("/Modules/Quick", True, False, True)>
    <InlineData("/Modules/Absent%20One", True, False, False)>
    <InlineData("/Modules/Quick/run.sh", False, True, True)>
    Public Sub HTTPFileAndDirectoryExists_AreFalseOnlyWhenTheServerSaysSo(ByVal StrPath As String, ByVal BolServerUp As Boolean, ByVal BolFile As Boolean, ByVal BolDirectory As Boolean)
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        Using Server As New TestServer(Install)
            If Not BolServerUp Then
                ' Taking the server down first makes both requests fail to connect.
                Server.Dispose()
            End If

            Assert.Equal(BolFile, HTTPFileExists(StrCurrentVersionURL & StrPath))
            Assert.Equal(BolDirectory, HTTPDirectoryExists(StrCurrentVersionURL & StrPath))
        End Using
    End Sub

    ''' <summary>
    ''' 40 and 32 characters are the hex lengths of SHA-1 and MD5 digests. The server's version
    ''' check returns version, date and size in that order, and three empty strings for a missing
    ''' file.
    ''' </summary>
    <Fact>
    Public Sub FileChecksumsVersionDateAndSize_AreThoseTheServerGivesForTheSameFile()
        Dim Install As New TestInstall
        Using Server As New TestServer(Install)
            Server.InstallProgram()
            Dim StrURL As String = StrCurrentVersionURL & "/RAPIER.exe"
            Dim StrLocal As String = Path.Combine(Server.Release, "RAPIER.exe")

            Assert.Equal(40, FileSHA1Checksum(StrLocal).Length)
            Assert.Equal(HTTPFileSHA1ChecksumCheck(StrURL), FileSHA1Checksum(StrLocal))
            Assert.Equal(32, FileMD5Checksum(StrLocal).Length)
            Assert.Equal(HTTPFileMD5ChecksumCheck(StrURL), FileMD5Checksum(StrLocal))
            Assert.Equal({"1.0.0.0", FileDate(StrLocal), FileSize(StrLocal)}, HTTPVersionCheck(StrURL))
            Assert.Equal({"", "", ""}, HTTPVersionCheck(StrCurrentVersionURL & "/Absent.exe"))
        End Using
    End Sub

    ''' <summary>
    ''' Writing under Results leaves the install checksum unchanged, while writing under Modules
    ''' changes it.
    ''' </summary>
    <Theory>
    <InlineData("Results\MACHINE\run.log", False)>
    <InlineData("Modules\Quick\run.sh", True)>
    Public Sub DirectorySHA1Checksum_ChangesWithTheInstallButNotWithResults(ByVal StrFile As String, ByVal BolChanges As Boolean)
        Dim Install As New TestInstall
        Install.AddModule("Quick", "Fast")
        Dim StrBefore As String = DirectorySHA1Checksum(StrRAPIERDirectory)
        Dim StrPath As String = Path.Combine(Install.Folder, StrFile.Replace("\"c, Path.DirectorySeparatorChar))
        Directory.CreateDirectory(Path.GetDirectoryName(StrPath))

        ' AppendAllText creates the file if it is missing, so each row adds or alters exactly one
        ' file.
        File.AppendAllText(StrPath, "changed")

        Assert.Equal(40, StrBefore.Length)
        Assert.Equal(BolChanges, StrBefore <> DirectorySHA1Checksum(StrRAPIERDirectory))
    End Sub

    ''' <summary>
    ''' True only when the two times are exactly one hour apart; one second more gives False, and so
    ''' does an empty remote time.
    ''' </summary>
    <Theory>
    <InlineData("2026-03-29 02:00:00", "2026-03-29 01:00:00", True)>
    <InlineData("2026-03-29 02:00:01", "2026-03-29 01:00:00", False)>
    <InlineData("2026-03-29 02:00:00", "", False)>
    Public Sub TestDSTBug_IsTrueOnlyForExactlyOneHourApart(ByVal StrLocal As String, ByVal StrRemote As String, ByVal BolExpected As Boolean)
        Assert.Equal(BolExpected, TestDSTBug(StrLocal, StrRemote))
    End Sub

End Class

''' <summary>
''' The update/upload server and mail sink stand-in (stubs/RAPIERServer) on free ports of 127.0.0.1, serving as release a
''' copy of the test install; RAPIER's settings are pointed at it.
''' </summary>
Friend Class TestServer
    Implements IDisposable

    ''' <summary>
    ''' All three folders sit in "&lt;install&gt;.server", beside the install rather than inside it.
    ''' </summary>
    Public ReadOnly Release, Uploads, Mail As String
    Private ReadOnly Install As TestInstall
    ''' <summary>
    ''' Both ports come from FreePort, one for HTTP and one for mail.
    ''' </summary>
    Private ReadOnly IntHttpPort, IntMailPort As Integer
    ''' <summary>
    ''' Set to Nothing by Dispose, which makes later Dispose calls do nothing.
    ''' </summary>
    Private ProcServer As Process

    Public Sub New(ByVal TheInstall As TestInstall)
        Install = TheInstall
        ' Keeping the server folders outside Install.Folder stops CopyRelease from copying them
        ' into the release.
        Release = Path.Combine(Install.Folder & ".server", "current")
        Uploads = Path.Combine(Install.Folder & ".server", "uploads")
        Mail = Path.Combine(Install.Folder & ".server", "mail")
        ' The release has to exist before the server starts serving it.
        CopyRelease()
        IntHttpPort = FreePort()
        IntMailPort = FreePort()

        ' Runs RAPIERServer.exe under mono with HTTP port, release, uploads, mail port and mail
        ' folder, in that order, each path quoted for spaces.
        ProcServer = Process.Start(New ProcessStartInfo("mono", String.Join(" ", {"""" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RAPIERServer.exe") & """",
                                   CStr(IntHttpPort), """" & Release & """", """" & Uploads & """", CStr(IntMailPort), """" & Mail & """"})) _
                                   With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the server prints its first line, so the settings below are used only after
        ' that.
        ProcServer.StandardOutput.ReadLine()

        ' Points the shared globals at this server, so code under test talks to it.
        StrCurrentVersionURL = "http://127.0.0.1:" & IntHttpPort & "/current"
        StrUploadURL = "http://127.0.0.1:" & IntHttpPort & "/upload"
        StrSMTPServer = "127.0.0.1"
        IntSMTPPort = IntMailPort
        StrEmailFrom = "rapier@localhost"
        StrEmailTo = "results@localhost"
    End Sub

    ''' <summary>Puts the built program, with settings for this server, into the install and the release.</summary>
    Public Sub InstallProgram()
        For Each StrFile As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            ' Takes RAPIER.exe, any file whose name begins with it (its config included), and the
            ' System.* assemblies beside it.
            If Path.GetFileName(StrFile).StartsWith("RAPIER.exe") Or Path.GetFileName(StrFile).StartsWith("System.") Then
                File.Copy(StrFile, Path.Combine(Install.Folder, Path.GetFileName(StrFile)))
            End If
        Next

        ' Only the three listed appSettings keys are rewritten, so the started program reaches
        ' this server; other keys keep their values.
        Dim StrConfig As String = Path.Combine(Install.Folder, "RAPIER.exe.config")
        Dim XConfig As XDocument = XDocument.Load(StrConfig)
        For Each XSetting As XElement In XConfig.Root.Element("appSettings").Elements("add")
            Select Case XSetting.Attribute("key").Value
                Case "CurrentVersionURL" : XSetting.SetAttributeValue("value", StrCurrentVersionURL)
                Case "UploadURL" : XSetting.SetAttributeValue("value", StrUploadURL)
                Case "SMTPPort" : XSetting.SetAttributeValue("value", CStr(IntSMTPPort))
            End Select
        Next
        XConfig.Save(StrConfig)

        ' Recopied so that the release holds the program and its edited config too.
        CopyRelease()
    End Sub

    Public Function StartProgram(ByVal StrArguments As String) As Process
        ' The arguments are appended as given, so callers supply their own quoting.
        Return Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Install.Folder, "RAPIER.exe") & """ " & StrArguments) With {.UseShellExecute = False})
    End Function

    ''' <summary>Presses a key in the program's window of that title once it shows, as the user (xdotool on the display).</summary>
    Public Shared Sub PressKey(ByVal StrTitle As String, ByVal StrKey As String)
        ' Up to 300 searches, about 200 ms apart; if the window never shows, the method returns
        ' without pressing anything.
        For IntWait As Integer = 1 To 300
            ' The ^ and $ anchors make xdotool match the whole title, not part of it.
            Using ProcXdotool As Process = Process.Start(New ProcessStartInfo("xdotool", "search --name ""^" & StrTitle & "$""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                ' Only the first matching window id is used; a null read means no match yet.
                Dim StrWindow As String = ProcXdotool.StandardOutput.ReadLine()
                ProcXdotool.WaitForExit()
                If StrWindow IsNot Nothing Then
                    ' A short pause before the key press.
                    Threading.Thread.Sleep(500)
                    Process.Start(New ProcessStartInfo("xdotool", "key --window " & StrWindow & " " & StrKey) With {.UseShellExecute = False}).WaitForExit()
                    Exit Sub
                End If
            End Using
            Threading.Thread.Sleep(200)
        Next
    End Sub

    Public Function ReleaseFiles() As String()
        ' Names only, sorted ordinally to match how tests sort the install's file names.
        Return Directory.GetFiles(Release).Select(Function(F) Path.GetFileName(F)).OrderBy(Function(N) N, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>The logs of the program's runs in this install, once one of them holds the text (or after a minute).</summary>
    Public Function WaitForLog(ByVal StrText As String) As String
        Dim StrLogs As String = ""
        ' Up to 600 polls 100 ms apart, about a minute. The last logs read are returned even
        ' without a match, so callers' assertions show what was there.
        For IntWait As Integer = 1 To 600
            ' Results may not exist until the program has started.
            If Not Directory.Exists(Path.Combine(Install.Folder, "Results")) Then
                Threading.Thread.Sleep(100)
                Continue For
            End If
            ' Every RAPIER.log under Results, at any depth, is read and joined.
            StrLogs = String.Join(vbNewLine, Directory.GetFiles(Path.Combine(Install.Folder, "Results"), "RAPIER.log", SearchOption.AllDirectories).Select(Function(F) File.ReadAllText(F)))
            If StrLogs.Contains(StrText) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return StrLogs
    End Function

    'The release is the install as it is, its results left out
    Private Sub CopyRelease()
        ' Deleted first so that files removed from the install do not linger in the release.
        If Directory.Exists(Release) Then
            Directory.Delete(Release, True)
        End If
        For Each StrFile As String In Directory.GetFiles(Install.Folder, "*", SearchOption.AllDirectories)
            ' The +1 skips the separator after the install folder's path.
            Dim StrRelative As String = StrFile.Substring(Install.Folder.Length + 1)
            ' Run output under Results is kept out of the release.
            If Not StrRelative.StartsWith("Results") Then
                Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(Release, StrRelative)))
                File.Copy(StrFile, Path.Combine(Release, StrRelative))
            End If
        Next
    End Sub

    Private Shared Function FreePort() As Integer
        ' Binding port 0 makes the system pick a free port; the listener stops at once so the
        ' server can bind it.
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim IntPort As Integer = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
        Return IntPort
    End Function

    ''' <summary>
    ''' Tests may call this early to take the server down inside a Using, and the second call from
    ''' End Using then finds ProcServer already Nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If ProcServer IsNot Nothing Then
            ProcServer.Kill()
            ProcServer.WaitForExit()
            ProcServer.Dispose()
            ProcServer = Nothing
        End If
    End Sub
End Class
