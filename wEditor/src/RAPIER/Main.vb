Namespace RAPIER
'The program's globals, its start and the procedures the forms call; paths are written with "\", NativePath gives the platform's form
Public Module Main

    'Setting a global version of FrmMain (set by FrmMain_Load)
    Public FrmMainAccess As FrmMain

    'Paths
    Public StrRAPIERDirectory As String = ""
    Public StrModuleDirectory As String = ""
    Public StrToolsDirectory As String = ""
    Public StrResultsDirectory As String = ""
    ''' <summary>
    ''' Written as MACHINE\yyyy-MM-dd\HH-mm-ss by SetStartupValues, once per start. The same value
    ''' names this run's folder and the zip, and is quoted in the e-mail body, so all three name the
    ''' same run.
    ''' </summary>
    Public StrMachineNameDateTimeAtLaunch As String = ""
    ''' <summary>
    ''' This run's folder under Results. Each module gets its own subfolder here, and
    ''' GenerateZipFile zips the whole folder.
    ''' </summary>
    Public StrLogDirectory As String = ""
    Public StrRAPIERLogFile As String = ""
    Public StrRAPIERZipFile As String = ""

    'Server
    Public StrCurrentVersionURL As String = ""
    Public StrUploadURL As String = ""
    ''' <summary>
    ''' SetStartupValues sets this to True and /noonlinecheck clears it;
    ''' BuildRemoteCommandLineArguments passes a False value on to the remote run.
    ''' </summary>
    Public BolOnlineCheck As Boolean = True
    Public BolOnline As Boolean = False
    Public StrAutoUpdateMode As String = ""
    Public BolUpdateRAPIEREXENeeded As Boolean = False
    ''' <summary>
    ''' UpdateRAPIEREXEFile downloads from this URL to StrRAPIEREXELocalFile, so both must be set
    ''' before it is called.
    ''' </summary>
    Public StrRAPIEREXERemoteURL As String = ""
    Public StrRAPIEREXELocalFile As String = ""

    'Mail server and addresses of the notice sent after an upload
    Public StrSMTPServer As String = ""
    ''' <summary>
    ''' SetStartupValues overwrites this with the SMTPPort setting, falling back to 25 when that
    ''' setting is absent.
    ''' </summary>
    Public IntSMTPPort As Integer = 25
    Public StrEmailFrom As String = ""
    Public StrEmailTo As String = ""

    'Modules: one entry per module, in list order
    '(0) name, (1) script path, (2) Fast/Slow, (3) description, (4) configuration, (5) required files
    Public ArrModules As String()() = New String()() {}
    ''' <summary>
    ''' Module names from /modules; this stays Nothing when the switch is not given.
    ''' </summary>
    Public ArrModulesIncludedList As String() = Nothing
    Public StrSelectMode As String = ""

    'Run settings
    Public BolEnableGUI As Boolean = True
    Public StrRAPIERRunDescription As String = ""
    Public BolRAPIERRunDescriptionRequired As Boolean = False
    Public BolZIPResults As Boolean = True
    Public BolUploadResults As Boolean = True
    Public BolForensicIntegrityCheck As Boolean = False
    Public BolCancelFlag As Boolean = False
    ''' <summary>
    ''' Reported in the header of the Post snapshot and in the forensic report.
    ''' </summary>
    Public LngTotalExecutionSeconds As Long = 0
    ''' <summary>
    ''' RunScriptWait parses this by name into ProcessPriorityClass when a module starts. A value
    ''' that names no member (Enum.Parse is case-sensitive here) is logged, and the script keeps its
    ''' default priority.
    ''' </summary>
    Public StrProcessPriority As String = "Normal"
    Public StrProcessOwner As String = ""

    'Remote run
    Public BolRemoteRun As Boolean = False
    Public StrRemoteSystemName As String = ""
    Public StrRemoteUserName As String = ""
    Public StrRemotePassword As String = ""
    Public BolRemoteRunInteractive As Boolean = False
    Public BolRemoteResultsRetain As Boolean = False
    Public StrRemoteResultsPath As String = ""
    Public BolRemoteAuthCanceled As Boolean = False
    Public StrRAPIERRemoteEXEFile As String = ""

    ''' <summary>
    ''' The name looked for in each module folder by ReadModuleDescriptor, and quoted in
    ''' BuildModuleList's skip messages.
    ''' </summary>
    Private Const StrModuleDescriptorFile As String = "module.ini"

#Region "Start"

    ''' <summary>
    ''' Windows Forms and its dialogs need the UI thread in a single-threaded apartment.
    ''' </summary>
    <STAThread()>
    Public Sub Main()
        Dim IntPackageExitCode As Integer

        'A remote package (GenerateRemotePackage) unpacks itself and runs the RAPIER inside
        If RunRemotePackage(GetType(Main).Assembly.Location, IntPackageExitCode) Then
            ' The package's own process ends here with the exit code of the RAPIER it unpacked and
            ' ran; the normal start below never runs.
            Environment.Exit(IntPackageExitCode)
        End If

        ' The install folder is the folder of the running assembly. This call must come before
        ' ReadCommandLine, because SetStartupValues resets every flag that the switches then
        ' change.
        Call SetStartupValues(IO.Path.GetDirectoryName(GetType(Main).Assembly.Location))
        ' Skip(1) drops the program path, which GetCommandLineArgs returns as the first element.
        Call ReadCommandLine(Environment.GetCommandLineArgs().Skip(1).ToArray())

        ' UpdateRAPIEREXEFile restarts the program with "updated" as its last argument; seeing it
        ' means the previous exe may still sit beside this one as .old.
        If InStr(Environment.CommandLine, " updated") > 0 Then
            Call RemoveReplacedRAPIEREXEFile()
        End If

        'FrmMain_Load does the rest (splash, modules, online check, silent and remote runs)
        Application.Run(New FrmMain)

        'Closing the main window does not reach EndProgram by itself
        Call EndProgram(0)
    End Sub

    Public Sub SetStartupValues(ByVal StrInstallDirectory As String)
        Dim DTLaunch As Date = Now

        ' Both separators are trimmed so the appends below never double one; for example
        ' "C:\RAPIER\" becomes "C:\RAPIER", and the modules folder becomes "C:\RAPIER\Modules".
        StrRAPIERDirectory = StrInstallDirectory.TrimEnd("\"c, "/"c)
        StrModuleDirectory = StrRAPIERDirectory & "\Modules"
        StrToolsDirectory = StrRAPIERDirectory & "\tools"
        StrResultsDirectory = StrRAPIERDirectory & "\Results"

        'MACHINE\date\time: three levels below Results, so "\..\..\..\" of this run's folder is Results
        StrMachineNameDateTimeAtLaunch = Environment.MachineName & "\" & Format(DTLaunch, "yyyy-MM-dd") & "\" & Format(DTLaunch, "HH-mm-ss")
        ' For a machine PC1 this gives Results\PC1\date\time, one folder per launch to the second.
        StrLogDirectory = StrResultsDirectory & "\" & StrMachineNameDateTimeAtLaunch
        StrRAPIERLogFile = StrLogDirectory & "\RAPIER.log"
        ' The zip sits directly in Results, with the three levels joined by "-"
        ' (PC1-date-time.zip). It therefore lies outside the run folder it is made from.
        StrRAPIERZipFile = StrResultsDirectory & "\" & Replace(StrMachineNameDateTimeAtLaunch, "\", "-") & ".zip"
        ' GenerateRemotePackage writes the package here and RunRemotePackage reads that layout
        ' back.
        StrRAPIERRemoteEXEFile = StrResultsDirectory & "\RAPIERRemote.exe"

        'Server and mail settings: the appSettings of RAPIER.exe.config
        With Configuration.ConfigurationManager.AppSettings
            ' A trailing "/" is dropped so that relative paths appended later by
            ' HTTPDirectorySHA1ChecksumCheck join the base with a single form.
            StrCurrentVersionURL = If(.Item("CurrentVersionURL"), "").TrimEnd("/"c)
            StrUploadURL = If(.Item("UploadURL"), "")
            StrSMTPServer = If(.Item("SMTPServer"), "")
            ' When SMTPPort is absent, "25" is converted, so the port defaults to 25.
            IntSMTPPort = CInt(If(.Item("SMTPPort"), "25"))
            StrEmailFrom = If(.Item("EmailFrom"), "")
            StrEmailTo = If(.Item("EmailTo"), "")
        End With

        StrProcessOwner = Environment.UserDomainName & "\" & Environment.UserName
        StrProcessPriority = "Normal"
        ' Resetting the run settings gives each call a fresh run state, which the tests rely on
        ' when they call this for every new install; BolOnlineCheck is set to True again here, so
        ' the tests clear it after the call.
        ArrModules = New String()() {}
        ArrModulesIncludedList = Nothing
        StrSelectMode = ""
        StrRAPIERRunDescription = ""
        BolRAPIERRunDescriptionRequired = False
        BolEnableGUI = True
        BolOnlineCheck = True
        BolOnline = False
        StrAutoUpdateMode = ""
        BolZIPResults = True
        BolUploadResults = True
        BolForensicIntegrityCheck = False
        BolRemoteRun = False
    End Sub

    'Anything that is not a "/" switch (such as "updated") is left alone
    Public Sub ReadCommandLine(ByVal StrArguments() As String)
        Dim StrArgument As String
        Dim StrSwitch As String
        Dim StrValue As String
        Dim IntColon As Integer

        For Each StrArgument In StrArguments
            ' Arguments shorter than two characters or not starting with "/" are skipped, so a
            ' lone "/" or "updated" changes nothing.
            If Len(StrArgument) < 2 OrElse Not StrArgument.StartsWith("/") Then
                Continue For
            End If

            ' Only the first colon splits switch from value. "/modules:A,B" has its colon at 9,
            ' giving switch Mid(2, 7) = "modules" and value "A,B"; "/retain:C:\R" keeps the value
            ' "C:\R" whole.
            IntColon = InStr(StrArgument, ":")
            If IntColon > 0 Then
                StrSwitch = LCase(Mid(StrArgument, 2, IntColon - 2))
                StrValue = Mid(StrArgument, IntColon + 1)
            Else
                StrSwitch = LCase(Mid(StrArgument, 2))
                StrValue = ""
            End If

            ' Switches are matched in lower case and unknown ones fall through silently.
            Select Case StrSwitch
                Case "nogui"
                    BolEnableGUI = False
                Case "select"
                    ' ProperCase turns "/select:FAST" and "/select:fast" alike into "Fast".
                    StrSelectMode = StrConv(StrValue, VbStrConv.ProperCase)
                Case "modules"
                    ArrModulesIncludedList = Split(StrValue, ",")
                Case "description"
                    StrRAPIERRunDescription = StrValue
                Case "descriptionrequired"
                    BolRAPIERRunDescriptionRequired = True
                Case "noonlinecheck"
                    BolOnlineCheck = False
                Case "autoupdate"
                    ' Lower-cased, so the mode compares the same whatever case was typed.
                    StrAutoUpdateMode = LCase(StrValue)
                Case "remote"
                    BolRemoteRun = True
                Case "retain"
                    BolRemoteResultsRetain = True
                    ' The path may be empty, as in "/retain" with no colon;
                    ' BuildRemoteCommandLineArguments passes retain on only when a path is set.
                    StrRemoteResultsPath = StrValue
                Case "forensic"
                    BolForensicIntegrityCheck = True
                Case "priority"
                    ' Kept as typed; it is checked only when a module is started with priority.
                    StrProcessPriority = StrValue
            End Select
        Next
    End Sub

    Public Sub EndProgram(ByVal IntExitCode As Integer)
        ' Environment.Exit ends the process at once, so anything a caller still needs done must
        ' happen before calling this.
        WriteLineToLogFile("Exiting RAPIER with exit code " & CStr(IntExitCode))

        Environment.Exit(IntExitCode)
    End Sub

#End Region

#Region "Logging"

    Public Sub WriteLineToLogFile(ByVal StrLine As String)
        Try
            ' Creating the run folder on each write lets logging work before anything else has
            ' made StrLogDirectory; an existing folder is left as it is.
            IO.Directory.CreateDirectory(ParentDirectory(StrRAPIERLogFile))
            ' Each entry reads "yyyy-MM-dd HH:mm:ss<TAB>text" with a line break. Any failure is
            ' swallowed, so a log problem never interrupts the caller.
            IO.File.AppendAllText(StrRAPIERLogFile, Format(Now, "yyyy-MM-dd HH:mm:ss") & vbTab & StrLine & vbNewLine)
        Catch ex As Exception
        End Try
    End Sub

    Public Function CharacterCount(ByVal StrText As String) As Integer
        ' VB's Len gives 0 for Nothing, where String.Length would throw.
        Return Len(StrText)
    End Function

    Public Sub WriteApplicationEventLogEntry(ByVal StrText As String)
        Try
            ' A missing source is first registered under the Application log. A failure at either
            ' step lands in the catch and is only logged.
            If Not EventLog.SourceExists("RAPIER") Then
                EventLog.CreateEventSource("RAPIER", "Application")
            End If

            EventLog.WriteEntry("RAPIER", StrText, EventLogEntryType.Information)

            WriteLineToLogFile("Application event log entry written")
        Catch ex As Exception
            WriteLineToLogFile("Unable to write the Application event log entry: " & ex.Message)
        End Try
    End Sub

    Public Sub OpenResultsDirectory()
        ' Results is created first, so the file manager always has a folder to open.
        DirectoryCreate(StrResultsDirectory)

        Try
            'Explorer on Windows, elsewhere the desktop's file manager through xdg-open
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                ' The quotes keep a path with blanks as one argument.
                Process.Start("explorer.exe", """" & StrResultsDirectory & """")
            Else
                ' UseShellExecute False starts xdg-open directly as a program, with the native
                ' path as its argument.
                Process.Start(New ProcessStartInfo("xdg-open", """" & NativePath(StrResultsDirectory) & """") With {.UseShellExecute = False})
            End If

            WriteLineToLogFile("Opened Results Directory " & StrResultsDirectory)
        Catch ex As Exception
            WriteLineToLogFile("Unable to open Results Directory " & StrResultsDirectory & ": " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Local file system"

    Public Function FileExists(ByVal StrPath As String) As Boolean
        Return IO.File.Exists(StrPath)
    End Function

    Public Function DirectoryExists(ByVal StrPath As String) As Boolean
        Return IO.Directory.Exists(StrPath)
    End Function

    Public Sub DirectoryCreate(ByVal StrPath As String)
        Try
            ' CreateDirectory makes every missing level and leaves an existing folder alone.
            ' Errors are logged and not raised, so callers carry on.
            IO.Directory.CreateDirectory(StrPath)
        Catch ex As Exception
            WriteLineToLogFile("Unable to create directory " & StrPath & ": " & ex.Message)
        End Try
    End Sub

    Public Sub DirectoryRemove(ByVal StrPath As String)
        Dim StrFile As String

        Try
            ' Clearing attributes such as read-only on every file below first lets
            ' Directory.Delete remove files it would otherwise refuse.
            For Each StrFile In IO.Directory.GetFiles(StrPath, "*", IO.SearchOption.AllDirectories)
                IO.File.SetAttributes(StrFile, IO.FileAttributes.Normal)
            Next

            IO.Directory.Delete(StrPath, True)
        Catch ex As Exception
            WriteLineToLogFile("Unable to remove directory " & StrPath & ": " & ex.Message)
        End Try
    End Sub

    Public Sub FileDelete(ByVal StrPath As String)
        Try
            ' For a missing file SetAttributes throws, so the catch logs it and nothing is
            ' deleted.
            IO.File.SetAttributes(StrPath, IO.FileAttributes.Normal)
            IO.File.Delete(StrPath)
        Catch ex As Exception
            WriteLineToLogFile("Unable to delete " & StrPath & ": " & ex.Message)
        End Try
    End Sub

    Public Sub DirectoryCopy(ByVal StrSource As String, ByVal StrDestination As String)
        Dim StrEntry() As String

        'The list is taken before copying, so a destination inside the source is not copied into itself
        For Each StrEntry In DirectoryListing(StrSource)
            ' The entry's name is what follows the source path and one separator. Source "C:\A\"
            ' trims to "C:\A" (4 characters), so entry "C:\A\x.txt" gives Mid from 6, which is
            ' "x.txt".
            Dim StrName As String = Mid(StrEntry(0), Len(StrSource.TrimEnd("\"c, "/"c)) + 2)
            Try
                If StrEntry(1) = "file" Then
                    ' The destination is created only when a file is copied into it, so a source
                    ' folder without files anywhere below it is not recreated.
                    IO.Directory.CreateDirectory(StrDestination)
                    IO.File.Copy(StrEntry(0), StrDestination & "\" & StrName, True)
                ElseIf IO.Path.GetFullPath(NativePath(StrEntry(0))) <> IO.Path.GetFullPath(NativePath(StrDestination)) Then
                    DirectoryCopy(StrEntry(0), StrDestination & "\" & StrName)
                End If
            Catch ex As Exception
                ' Each entry has its own catch, so one failed copy is logged and the rest still
                ' go.
                WriteLineToLogFile("Unable to copy " & StrEntry(0) & ": " & ex.Message)
            End Try
        Next
    End Sub

    'Immediate children of a folder: (0) full path, (1) "file" or "directory"
    Public Function DirectoryListing(ByVal StrDirectory As String) As String()()
        Dim LstEntries As New List(Of String())
        ' Entries are built as base\name with "\" on every platform, matching the program's path
        ' form; DirectoryCopy cuts this base plus one separator to get each name.
        Dim StrBase As String = StrDirectory.TrimEnd("\"c, "/"c)
        Dim StrPath As String

        Try
            ' Folders are listed before files.
            For Each StrPath In IO.Directory.GetDirectories(StrDirectory)
                LstEntries.Add(New String() {StrBase & "\" & IO.Path.GetFileName(StrPath), "directory"})
            Next
            For Each StrPath In IO.Directory.GetFiles(StrDirectory)
                LstEntries.Add(New String() {StrBase & "\" & IO.Path.GetFileName(StrPath), "file"})
            Next
        Catch ex As Exception
            ' When listing fails part way, the entries gathered so far are still returned; for
            ' example the folders may be listed but not the files.
            WriteLineToLogFile("Unable to list " & StrDirectory & ": " & ex.Message)
        End Try

        Return LstEntries.ToArray()
    End Function

    Public Function FileVersion(ByVal StrPath As String) As String
        Dim StrFile As String

        Try
            'The version reader needs the name in its stored letter case
            For Each StrFile In IO.Directory.GetFiles(ParentDirectory(StrPath))
                ' The given name is compared to each stored name without regard to case. Asked for
                ' "...\tool.EXE" in a folder holding "Tool.exe", StrPath becomes the stored
                ' "...\Tool.exe".
                If String.Equals(IO.Path.GetFileName(StrFile), Mid(StrPath, Len(ParentDirectory(StrPath)) + 2), StringComparison.OrdinalIgnoreCase) Then
                    StrPath = StrFile
                End If
            Next

            With FileVersionInfo.GetVersionInfo(StrPath)
                Return String.Format("{0}.{1}.{2}.{3}", .FileMajorPart, .FileMinorPart, .FileBuildPart, .FilePrivatePart)
            End With
        Catch ex As Exception
            Return "0.0.0.0"
        End Try
    End Function

    Public Function FileDate(ByVal StrPath As String) As String
        Try
            ' Seconds resolution in a fixed layout, the form TestDSTBug parses. The catch returns
            ' "" when the time can't be read.
            Return IO.File.GetLastWriteTimeUtc(StrPath).ToString("yyyy-MM-dd HH:mm:ss")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function FileSize(ByVal StrPath As String) As String
        Try
            ' Size in bytes as decimal text. FileInfo.Length throws for a missing file, so that
            ' case gives "".
            Return CStr(New IO.FileInfo(StrPath).Length)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    'True when two FileDate values lie exactly one hour apart (a daylight saving shift)
    Public Function TestDSTBug(ByVal StrLocalDate As String, ByVal StrRemoteDate As String) As Boolean
        Dim DTLocal As Date
        Dim DTRemote As Date

        ' Both strings must parse in FileDate's layout. Times 10:00:00 and 11:00:00 on the same
        ' day differ by 3600 seconds and give True; 3599 seconds, or an unparsable value such as
        ' "", gives False.
        If Date.TryParseExact(StrLocalDate, "yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, DTLocal) _
           And Date.TryParseExact(StrRemoteDate, "yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, DTRemote) Then
            Return Math.Abs(DTLocal.Subtract(DTRemote).TotalSeconds) = 3600
        End If

        Return False
    End Function

    Public Function FileSHA1Checksum(ByVal StrPath As String) As String
        ' Each call creates its own hash object, so checksums don't share state.
        Return FileChecksum(StrPath, Security.Cryptography.SHA1.Create())
    End Function

    Public Function FileMD5Checksum(ByVal StrPath As String) As String
        Return FileChecksum(StrPath, Security.Cryptography.MD5.Create())
    End Function

    'Lower-case hex of the file's hash; "" when the file can't be read
    Private Function FileChecksum(ByVal StrPath As String, ByVal Hash As Security.Cryptography.HashAlgorithm) As String
        Try
            Using FS As IO.FileStream = IO.File.OpenRead(StrPath)
                ' The whole file is streamed through the hash. The hex is joined without dashes
                ' and lower-cased, so bytes 0A-1B read "0a1b".
                Return BitConverter.ToString(Hash.ComputeHash(FS)).Replace("-", "").ToLowerInvariant()
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

    'Folder part of a path written with "\" or "/"
    Private Function ParentDirectory(ByVal StrPath As String) As String
        ' The cut falls at the later of the last "\" and last "/": "C:\A\b.txt" gives Left 4 =
        ' "C:\A". A path with no separator gives length -1, which Left rejects with an exception,
        ' so callers must pass one with a separator.
        Return Microsoft.VisualBasic.Left(StrPath, Math.Max(InStrRev(StrPath, "\"), InStrRev(StrPath, "/")) - 1)
    End Function

    'A path in the platform's own form, for other programs and for System.IO.Path
    Private Function NativePath(ByVal StrPath As String) As String
        ' Windows paths come back unchanged; elsewhere "C:\A\b" becomes "C:/A/b".
        Return StrPath.Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function

#End Region

#Region "Modules"

    'Fills ArrModules from the module.ini of each folder under StrModuleDirectory, in folder name order
    Public Sub BuildModuleList()
        Dim LstModules As New List(Of String())
        Dim StrFolder As String
        Dim StrModuleFolder As String

        ' Cleared first, so if listing the Modules folder throws (it is not caught here), the
        ' caller sees an empty list rather than the previous one.
        ArrModules = New String()() {}

        Dim StrFolders As New List(Of String)
        For Each StrFolder In IO.Directory.GetDirectories(StrModuleDirectory)
            StrFolders.Add(IO.Path.GetFileName(StrFolder))
        Next
        ' Names are sorted case-insensitively so the order does not depend on the platform's
        ' listing order: "b", "A", "c" gives A, b, c.
        StrFolders.Sort(StringComparer.OrdinalIgnoreCase)

        For Each StrFolder In StrFolders
            StrModuleFolder = StrModuleDirectory.TrimEnd("\"c, "/"c) & "\" & StrFolder

            Dim DictModule As Dictionary(Of String, String) = ReadModuleDescriptor(StrModuleFolder)

            If DictModule Is Nothing Then
                WriteLineToLogFile(vbTab & "Skipping " & StrFolder & ": no " & StrModuleDescriptorFile)
            ElseIf DictModule("Script") = "" Then
                WriteLineToLogFile(vbTab & "Skipping " & StrFolder & ": no Script in " & StrModuleDescriptorFile)
            Else
                If DictModule("Name") = "" Then
                    ' A descriptor without Name falls back to the folder name.
                    DictModule("Name") = StrFolder
                End If

                ' The script path is stored as folder\Script. RunRAPIERModule matches on this
                ' exact string, and ConfigureModule and GenerateRemotePackage recover the module
                ' folder from it with ParentDirectory.
                LstModules.Add(New String() {DictModule("Name"), StrModuleFolder & "\" & DictModule("Script"), DictModule("Speed"),
                                             DictModule("Description"), DictModule("Config"), DictModule("RequiredFiles")})
            End If
        Next

        ArrModules = LstModules.ToArray()
    End Sub

    'Key=Value lines of a module folder's descriptor; Nothing when the folder has none
    Private Function ReadModuleDescriptor(ByVal StrModuleFolder As String) As Dictionary(Of String, String)
        Dim StrDescriptor As String = StrModuleFolder & "\" & StrModuleDescriptorFile
        ' Keys ignore case, so "script=run.sh" fills Script.
        Dim DictModule As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim StrLine As String
        Dim StrKey As String

        If Not IO.File.Exists(StrDescriptor) Then
            Return Nothing
        End If

        ' The six known keys are seeded with "" so callers can index them without
        ' KeyNotFoundException; unknown keys are stored too.
        For Each StrKey In New String() {"Name", "Script", "Speed", "Description", "Config", "RequiredFiles"}
            DictModule(StrKey) = ""
        Next

        For Each StrLine In IO.File.ReadAllLines(StrDescriptor)
            StrLine = Trim(StrLine)
            ' A line counts only when its "=" follows at least one character and it doesn't start
            ' with ";" or "#". "Script = run.sh" gives Script -> "run.sh", "A=b=c" gives A ->
            ' "b=c", and a later duplicate key overwrites an earlier one.
            If InStr(StrLine, "=") > 1 And Not StrLine.StartsWith(";") And Not StrLine.StartsWith("#") Then
                DictModule(Trim(Microsoft.VisualBasic.Left(StrLine, InStr(StrLine, "=") - 1))) = Trim(Mid(StrLine, InStr(StrLine, "=") + 1))
            End If
        Next

        Return DictModule
    End Function

    Public Function ValidateModuleRequiredFiles(ByVal StrModuleFolder As String) As Boolean
        Dim DictModule As Dictionary(Of String, String) = ReadModuleDescriptor(StrModuleFolder)
        Dim StrFile As String
        Dim BolAllPresent As Boolean = True

        If DictModule Is Nothing Then
            Return False
        End If

        ' The script is checked along with the required files. Script=run.sh with RequiredFiles="
        ' a.exe, data" gives run.sh, a.exe and data; the empty item left by an empty RequiredFiles
        ' is skipped.
        For Each StrFile In Split(DictModule("Script") & "," & DictModule("RequiredFiles"), ",")
            StrFile = Trim(StrFile)
            ' A folder of that name also counts as present. Every item is checked rather than
            ' stopping at the first miss, so each missing one is logged.
            If StrFile <> "" AndAlso Not (FileExists(StrModuleFolder & "\" & StrFile) Or DirectoryExists(StrModuleFolder & "\" & StrFile)) Then
                WriteLineToLogFile(vbTab & "Required file missing: " & StrModuleFolder & "\" & StrFile)
                BolAllPresent = False
            End If
        Next

        Return BolAllPresent
    End Function

    'This run's folder for the module (StrLogDirectory\name) is the script's working folder and first argument
    Public Function RunRAPIERModule(ByVal StrScriptPath As String) As Integer
        Dim StrModule() As String
        ' The script's file name is the fallback name when the path is not among ArrModules.
        Dim StrModuleName As String = Mid(StrScriptPath, Math.Max(InStrRev(StrScriptPath, "\"), InStrRev(StrScriptPath, "/")) + 1)

        For Each StrModule In ArrModules
            ' The match is on the exact stored path, so callers should pass ArrModules(i)(1) as it
            ' stands.
            If StrModule(1) = StrScriptPath Then
                StrModuleName = StrModule(0)
                Exit For
            End If
        Next

        ' For module Collect this gives Results\PC1\date\time\Collect.
        Dim StrOutputDirectory As String = StrLogDirectory & "\" & StrModuleName

        DirectoryCreate(StrOutputDirectory)

        ' The output folder is both the working folder and the single quoted argument. Priority
        ' applies, and the script's exit code, or -1 when it can't start, is returned.
        Return RunScriptWait(StrScriptPath, """" & NativePath(StrOutputDirectory) & """", StrOutputDirectory, True)
    End Function

    Public Sub ConfigureModule(ByVal StrModuleName As String)
        Dim StrModule() As String

        For Each StrModule In ArrModules
            ' Only the first module with this name that has a Config entry is configured. Its
            ' Config script runs from the module folder with no arguments and without the run
            ' priority, and its exit code is discarded.
            If StrModule(0) = StrModuleName And StrModule(4) <> "" Then
                Dim StrModuleFolder As String = ParentDirectory(StrModule(1))

                WriteLineToLogFile("Configuring " & StrModuleName)

                RunScriptWait(StrModuleFolder & "\" & StrModule(4), "", StrModuleFolder, False)

                Exit For
            End If
        Next
    End Sub

    'Starts a script by its type and waits for it while the window stays responsive; returns its exit code
    Private Function RunScriptWait(ByVal StrScriptPath As String, ByVal StrArguments As String, ByVal StrWorkingDirectory As String, ByVal BolUsePriority As Boolean) As Integer
        Dim StrScript As String = NativePath(StrScriptPath)
        Dim PSI As New ProcessStartInfo

        ' The interpreter is chosen by extension without regard to case: "run.sh" runs as sh
        ' "path" args, and "x.PS1" through PowerShell with the execution policy bypassed.
        Select Case LCase(IO.Path.GetExtension(StrScript))
            Case ".bat", ".cmd"
                PSI.FileName = "cmd.exe"
                PSI.Arguments = "/c """ & StrScript & """ " & StrArguments
            Case ".vbs", ".js", ".wsf"
                PSI.FileName = "cscript.exe"
                PSI.Arguments = "//nologo """ & StrScript & """ " & StrArguments
            Case ".ps1"
                PSI.FileName = "powershell.exe"
                PSI.Arguments = "-ExecutionPolicy Bypass -File """ & StrScript & """ " & StrArguments
            Case ".sh"
                PSI.FileName = "sh"
                PSI.Arguments = """" & StrScript & """ " & StrArguments
            ' A file with no extension is started directly as a program.
            Case ".exe", ""
                PSI.FileName = StrScript
                PSI.Arguments = StrArguments
            Case Else
                'Documents open with their own program
                PSI.FileName = StrScript
                ' No Arguments are set for documents, so they don't receive the output folder.
                PSI.UseShellExecute = True
        End Select

        ' Every kind except documents runs without the shell and without a console window.
        If Not PSI.UseShellExecute Then
            PSI.UseShellExecute = False
            PSI.CreateNoWindow = True
        End If
        ' Set in both branches, so even a document opens with the module folder as its working
        ' folder.
        PSI.WorkingDirectory = NativePath(StrWorkingDirectory)

        Try
            WriteLineToLogFile("Starting " & PSI.FileName & " " & PSI.Arguments)

            Using ProcScript As Process = Process.Start(PSI)
                If ProcScript Is Nothing Then
                    ' Process.Start returns Nothing when no new process was started, for example
                    ' when a running program takes the document; that counts as exit code 0.
                    Return 0
                End If

                If BolUsePriority Then
                    Try
                        ' Setting a priority can fail, for instance when the name is not a
                        ' ProcessPriorityClass member or the process has already ended; that is
                        ' logged and the run goes on.
                        ProcScript.PriorityClass = CType([Enum].Parse(GetType(ProcessPriorityClass), StrProcessPriority), ProcessPriorityClass)
                    Catch ex As Exception
                        WriteLineToLogFile("Unable to set priority " & StrProcessPriority & ": " & ex.Message)
                    End Try
                End If

                Return WaitForExitResponsive(ProcScript, StrScriptPath)
            End Using
        Catch ex As Exception
            WriteLineToLogFile("Unable to run " & StrScriptPath & ": " & ex.Message)

            ' -1 marks a script that could not be started.
            Return -1
        End Try
    End Function

    'Waits for the process while the window stays responsive, then logs and returns its exit code
    Private Function WaitForExitResponsive(ByVal ProcRunning As Process, ByVal StrName As String) As Integer
        ' Polls every 100 ms and pumps the message queue in between, so the window repaints and
        ' timers tick. Event handlers, clicks included, can run during the wait.
        Do Until ProcRunning.WaitForExit(100)
            Application.DoEvents()
        Loop

        ' ExitCode is read only after the exit is confirmed, when it is valid.
        WriteLineToLogFile(StrName & " exited with code " & CStr(ProcRunning.ExitCode))

        Return ProcRunning.ExitCode
    End Function

#End Region

#Region "Forensic integrity and zip"

    'Path, size and write time of each file under the install and temporary folders (results left out)
    Public Sub GenerateForensicSnapshot(ByVal StrPrePost As String)
        Dim LstLines As New List(Of String)
        Dim StrRoot As String

        ' The install and temporary folders are walked; AddSnapshotLines leaves out Results, so
        ' the run's own output does not show as a change.
        For Each StrRoot In New String() {StrRAPIERDirectory, IO.Path.GetTempPath()}
            AddSnapshotLines(IO.Path.GetFullPath(NativePath(StrRoot)), LstLines)
        Next
        ' Ordinal sorting gives Pre and Post the same order whatever the listing order was.
        LstLines.Sort(StringComparer.Ordinal)

        ' Header lines start with "#" so ReadSnapshot skips them.
        LstLines.Insert(0, "# RAPIER Forensic Integrity " & StrPrePost & "-Snapshot " & Format(Now, "yyyy-MM-dd HH:mm:ss"))
        If StrPrePost = "Post" Then
            ' Only the Post snapshot carries the execution time, as its second line.
            LstLines.Insert(1, "# Total Module Execution Time: " & CStr(LngTotalExecutionSeconds) & " seconds")
        End If

        Try
            DirectoryCreate(StrLogDirectory & "\ForensicIntegrity")
            ' Written as Pre.txt or Post.txt, the names DiffForensicSnapshots reads, so StrPrePost
            ' should be "Pre" or "Post".
            IO.File.WriteAllLines(StrLogDirectory & "\ForensicIntegrity\" & StrPrePost & ".txt", LstLines.ToArray())
        Catch ex As Exception
            WriteLineToLogFile("Unable to write the " & StrPrePost & "-Snapshot: " & ex.Message)
        End Try
    End Sub

    'path<TAB>size<TAB>write time (UTC) for each file below the folder
    Private Sub AddSnapshotLines(ByVal StrDirectory As String, ByVal LstLines As List(Of String))
        Dim StrPath As String

        ' Full paths are compared, ignoring case and trailing separators, so Results and
        ' everything below it is skipped wherever it appears in the walk.
        If String.Equals(StrDirectory.TrimEnd(IO.Path.DirectorySeparatorChar), IO.Path.GetFullPath(NativePath(StrResultsDirectory)).TrimEnd(IO.Path.DirectorySeparatorChar), StringComparison.OrdinalIgnoreCase) Then
            Exit Sub
        End If

        Try
            For Each StrPath In IO.Directory.GetFiles(StrDirectory)
                Dim FI As New IO.FileInfo(StrPath)
                ' For example "/tmp/x.txt<TAB>120<TAB>...": seven fractional digits make a rewrite
                ' within the same second show as changed.
                LstLines.Add(StrPath & vbTab & CStr(FI.Length) & vbTab & FI.LastWriteTimeUtc.ToString("yyyy-MM-dd HH:mm:ss.fffffff"))
            Next
            For Each StrPath In IO.Directory.GetDirectories(StrDirectory)
                ' Each subfolder has its own catch, so an unreadable one is left out alone. An
                ' exception in this folder ends its own listing, and lines already added stay.
                AddSnapshotLines(StrPath, LstLines)
            Next
        Catch ex As Exception
            'A folder that can't be read is left out
        End Try
    End Sub

    Public Sub DiffForensicSnapshots()
        Dim StrForensicDirectory As String = StrLogDirectory & "\ForensicIntegrity"
        ' A missing snapshot reads as empty; with no Pre.txt every file in Post is reported as
        ' Added.
        Dim DictPre As Dictionary(Of String, String) = ReadSnapshot(StrForensicDirectory & "\Pre.txt")
        Dim DictPost As Dictionary(Of String, String) = ReadSnapshot(StrForensicDirectory & "\Post.txt")
        Dim LstReport As New List(Of String)
        Dim IntAdded, IntRemoved, IntChanged As Integer
        Dim StrPath As String

        LstReport.Add("RAPIER Forensic Integrity Report")
        LstReport.Add("Total Module Execution Time: " & CStr(LngTotalExecutionSeconds) & " seconds")

        For Each StrPath In DictPost.Keys
            If Not DictPre.ContainsKey(StrPath) Then
                LstReport.Add("Added: " & StrPath & vbTab & DictPost(StrPath))
                IntAdded = IntAdded + 1
            ElseIf DictPre(StrPath) <> DictPost(StrPath) Then
                LstReport.Add("Changed: " & StrPath & vbTab & DictPre(StrPath) & " -> " & DictPost(StrPath))
                IntChanged = IntChanged + 1
            End If
        Next
        ' A second pass over Pre finds paths that Post lacks.
        For Each StrPath In DictPre.Keys
            If Not DictPost.ContainsKey(StrPath) Then
                LstReport.Add("Removed: " & StrPath & vbTab & DictPre(StrPath))
                IntRemoved = IntRemoved + 1
            End If
        Next

        ' The last line sums up, for example "2 added, 0 removed, 1 changed".
        LstReport.Add(CStr(IntAdded) & " added, " & CStr(IntRemoved) & " removed, " & CStr(IntChanged) & " changed")

        Try
            IO.File.WriteAllLines(StrForensicDirectory & "\Report.txt", LstReport.ToArray())
        Catch ex As Exception
            WriteLineToLogFile("Unable to write the Forensic Integrity report: " & ex.Message)
        End Try
    End Sub

    'path -> "size<TAB>write time" of a snapshot file; empty when it is missing
    Private Function ReadSnapshot(ByVal StrSnapshotFile As String) As Dictionary(Of String, String)
        Dim DictSnapshot As New Dictionary(Of String, String)
        Dim StrLine As String

        If FileExists(StrSnapshotFile) Then
            For Each StrLine In IO.File.ReadAllLines(StrSnapshotFile)
                If Not StrLine.StartsWith("#") And InStr(StrLine, vbTab) > 0 Then
                    ' The key is the text up to the first tab and the value is the rest,
                    ' "size<TAB>time"; a duplicate path keeps its last value.
                    DictSnapshot(Microsoft.VisualBasic.Left(StrLine, InStr(StrLine, vbTab) - 1)) = Mid(StrLine, InStr(StrLine, vbTab) + 1)
                End If
            Next
        End If

        Return DictSnapshot
    End Function

    Public Sub GenerateZipFile()
        If BolZIPResults = False Then
            WriteLineToLogFile("Auto-Zip is off, results not zipped")
            Exit Sub
        End If

        Try
            ' CreateFromDirectory throws when the zip already exists, so an earlier one of the
            ' same name is deleted first.
            If FileExists(StrRAPIERZipFile) Then
                FileDelete(StrRAPIERZipFile)
            End If
            DirectoryCreate(ParentDirectory(StrRAPIERZipFile))

            ' The whole run folder, this run's log included, goes in, so log lines written after
            ' this point are not in the zip.
            IO.Compression.ZipFile.CreateFromDirectory(NativePath(StrLogDirectory), NativePath(StrRAPIERZipFile))

            WriteLineToLogFile("Results zipped to " & StrRAPIERZipFile)
        Catch ex As Exception
            WriteLineToLogFile("Unable to zip results to " & StrRAPIERZipFile & ": " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Server: update, upload and e-mail"

    'Milliseconds the online check at start waits for the server
    Private Const IntOnlineCheckTimeout As Integer = 5000

    Public Function TestUploadConnection(ByVal BolSetOnlineStatus As Boolean) As Boolean
        ' Any successful answer to ?op=ping counts as connected, an empty body included; an error
        ' status or no answer within 5 seconds gives Nothing.
        Dim BolConnected As Boolean = HTTPRequest(StrUploadURL, "ping", , IntOnlineCheckTimeout) IsNot Nothing

        If BolSetOnlineStatus Then
            ' BolOnline changes only when the caller asks for it.
            BolOnline = BolConnected
        End If

        Return BolConnected
    End Function

    'As the server computes it: a line "\relative\path" (lower case) TAB SHA1 LF per file (results and rapier.pdb left
    'out), the lines in ordinal order, as UTF-8
    Public Function DirectorySHA1Checksum(ByVal StrDirectory As String) As String
        Dim LstLines As New List(Of String)
        ' The trailing separator is trimmed so each relative path keeps a leading one: folder
        ' "/opt/R" and file "/opt/R/Tools/a.exe" give "\tools\a.exe".
        Dim StrFolder As String = NativePath(StrDirectory).TrimEnd(IO.Path.DirectorySeparatorChar)
        Dim StrFile As String

        Try
            For Each StrFile In IO.Directory.GetFiles(StrFolder, "*", IO.SearchOption.AllDirectories)
                Dim StrRelative As String = StrFile.Substring(StrFolder.Length).Replace(IO.Path.DirectorySeparatorChar, "\"c).ToLowerInvariant()
                ' This is a substring test, so any path containing "\results" or "\rapier.pdb",
                ' such as "\tools\results.txt", is also left out.
                If Not StrRelative.Contains("\results") And Not StrRelative.Contains("\rapier.pdb") Then
                    ' A file that can't be read still adds a line, with an empty checksum.
                    LstLines.Add(StrRelative & vbTab & FileSHA1Checksum(StrFile) & vbLf)
                End If
            Next
        Catch ex As Exception
            WriteLineToLogFile("Unable to compute the checksum of " & StrDirectory & ": " & ex.Message)
            ' Any listing failure gives "", which is never equal to a 40-character hex digest.
            Return ""
        End Try
        LstLines.Sort(StringComparer.Ordinal)

        Using Hash As Security.Cryptography.SHA1 = Security.Cryptography.SHA1.Create()
            ' The sorted lines, each ending in LF, are joined and hashed as UTF-8; the result is
            ' lower-case hex without dashes.
            Return BitConverter.ToString(Hash.ComputeHash(Text.Encoding.UTF8.GetBytes(String.Concat(LstLines)))).Replace("-", "").ToLowerInvariant()
        End Using
    End Function

    Public Function HTTPDirectorySHA1ChecksumCheck(ByVal StrRelativePath As String) As String
        ' The relative path's "\" becomes "/", and it is appended to the version URL: "\tools"
        ' asks for base + "/tools?op=dirsha1". No answer gives "".
        Return If(HTTPRequest(StrCurrentVersionURL & Replace(StrRelativePath, "\", "/"), "dirsha1"), "").Trim()
    End Function

    '(0) name, (1) "file" or "dir"; empty when the folder can't be listed
    Public Function HTTPDirectoryListing(ByVal StrURL As String) As String()()
        Dim LstEntries As New List(Of String())
        Dim StrLine As String

        ' The answer is read as lines of "name<TAB>kind". Empty names, "." and "..", and names
        ' containing "/" or "\" are dropped, so each entry kept is a direct child of the folder.
        For Each StrLine In Split(If(HTTPRequest(StrURL, "list"), ""), vbLf)
            Dim StrEntry() As String = Split(StrLine, vbTab)
            If StrEntry.Length = 2 AndAlso StrEntry(0) <> "" And StrEntry(0) <> "." And StrEntry(0) <> ".." And InStr(StrEntry(0), "/") = 0 And InStr(StrEntry(0), "\") = 0 Then
                LstEntries.Add(StrEntry)
            End If
        Next

        Return LstEntries.ToArray()
    End Function

    Public Function HTTPFileSHA1ChecksumCheck(ByVal StrURL As String) As String
        Return If(HTTPRequest(StrURL, "sha1"), "").Trim()
    End Function

    Public Function HTTPFileMD5ChecksumCheck(ByVal StrURL As String) As String
        Return If(HTTPRequest(StrURL, "md5"), "").Trim()
    End Function

    '(0) file version, (1) date in FileDate's form, (2) size; three empty values when unknown
    Public Function HTTPVersionCheck(ByVal StrURL As String) As String()
        Dim StrInfo() As String = Split(If(HTTPRequest(StrURL, "info"), "").Trim(), vbTab)

        If StrInfo.Length <> 3 Then
            Return New String() {"", "", ""}
        End If

        Return StrInfo
    End Function

    'False only when the server says the file is absent (or a folder), so an unreachable server deletes nothing
    Public Function HTTPFileExists(ByVal StrURL As String) As Boolean
        Return HTTPExists(StrURL, "file")
    End Function

    Public Function HTTPDirectoryExists(ByVal StrURL As String) As Boolean
        Return HTTPExists(StrURL, "dir")
    End Function

    Private Function HTTPExists(ByVal StrURL As String, ByVal StrKind As String) As Boolean
        Dim IntStatus As Integer
        Dim StrAnswer As String = HTTPRequest(StrURL, "exists", IntStatus)

        ' Only a 404 means absent. Any other failure returns True, and an answer must equal
        ' StrKind after trimming, so an entry answered as "file" is not a folder.
        If IntStatus = Net.HttpStatusCode.NotFound Then
            Return False
        ElseIf StrAnswer Is Nothing Then
            Return True
        End If

        Return StrAnswer.Trim() = StrKind
    End Function

    Public Sub UpdateFile(ByVal StrURL As String, ByVal StrLocalFile As String)
        ' The download goes to a ".new" file beside the target, and the current file is replaced
        ' only after the download succeeds.
        If DownloadFile(StrURL, StrLocalFile & ".new") Then
            ReplaceFile(StrLocalFile & ".new", StrLocalFile)
        End If
    End Sub

    'A running exe can't be deleted on Windows but can be renamed: it is left as .old for the restarted RAPIER to remove
    Public Sub UpdateRAPIEREXEFile()
        Dim StrExe As String = GetType(Main).Assembly.Location
        Dim StrArguments As String = ""
        Dim StrArgument As String

        ' Both the download and the replacement must succeed; otherwise the program keeps running
        ' unrestarted.
        If Not DownloadFile(StrRAPIEREXERemoteURL, StrRAPIEREXELocalFile & ".new") OrElse Not ReplaceFile(StrRAPIEREXELocalFile & ".new", StrRAPIEREXELocalFile) Then
            Exit Sub
        End If

        For Each StrArgument In Environment.GetCommandLineArgs().Skip(1)
            ' Earlier "updated" arguments are dropped and one is added at the end, so repeated
            ' updates don't pile them up.
            If StrArgument <> "updated" Then
                StrArguments = StrArguments & FrmMain.QuoteArgument(StrArgument) & " "
            End If
        Next
        StrArguments = StrArguments & "updated"

        Try
            ' Under Mono the program runs as an argument of the runtime (the current process's
            ' main module); elsewhere the exe is started directly.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                Process.Start(New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, NativeArguments(FrmMain.QuoteArgument(StrExe) & " " & StrArguments)) With {.UseShellExecute = False})
            Else
                Process.Start(New ProcessStartInfo(StrExe, StrArguments) With {.UseShellExecute = False})
            End If

            WriteLineToLogFile("Restarting " & StrExe & " " & StrArguments)
        Catch ex As Exception
            WriteLineToLogFile("Unable to restart " & StrExe & ": " & ex.Message)
            Exit Sub
        End Try

        ' The program ends only after the restart has started; if the restart failed, the method
        ' has already returned.
        Call EndProgram(0)
    End Sub

    'The exe UpdateRAPIEREXEFile renamed aside; its process may still be ending
    Private Sub RemoveReplacedRAPIEREXEFile()
        Dim StrOldFile As String = GetType(Main).Assembly.Location & ".old"

        ' Up to 50 tries, 200 ms apart (about 10 seconds), while the previous process lets go of
        ' the file. After that it gives up without logging.
        For IntTry As Integer = 1 To 50
            Try
                If IO.File.Exists(StrOldFile) Then
                    IO.File.Delete(StrOldFile)
                End If
                ' Reached after the delete, or at once when there is no .old file.
                Exit Sub
            Catch ex As Exception
                Threading.Thread.Sleep(200)
            End Try
        Next
    End Sub

    Private Function DownloadFile(ByVal StrURL As String, ByVal StrLocalFile As String) As Boolean
        Try
            ' The target folder is created first. On failure the partial file is deleted, and when
            ' none exists FileDelete only logs that.
            DirectoryCreate(ParentDirectory(StrLocalFile))

            Using WC As New Net.WebClient
                WC.DownloadFile(StrURL, StrLocalFile)
            End Using

            WriteLineToLogFile("Downloaded " & StrURL)

            Return True
        Catch ex As Exception
            WriteLineToLogFile("Unable to download " & StrURL & ": " & ex.Message)
            FileDelete(StrLocalFile)

            Return False
        End Try
    End Function

    Private Function ReplaceFile(ByVal StrNewFile As String, ByVal StrLocalFile As String) As Boolean
        Try
            If IO.File.Exists(StrLocalFile) Then
                Try
                    IO.File.Delete(StrLocalFile)
                Catch ex As Exception
                    ' A file that can't be deleted, such as a running exe, is renamed to .old. If
                    ' a .old file already exists this Move throws too, the outer catch returns
                    ' False, and the .new file stays.
                    IO.File.Move(StrLocalFile, StrLocalFile & ".old")
                End Try
            End If
            ' The new file takes the target's name only after the old one is gone or renamed
            ' aside.
            IO.File.Move(StrNewFile, StrLocalFile)

            Return True
        Catch ex As Exception
            WriteLineToLogFile("Unable to replace " & StrLocalFile & ": " & ex.Message)

            Return False
        End Try
    End Function

    'GETs StrURL?op=StrOperation and returns the answer; Nothing when there is none or it is an error (IntStatus: HTTP status, 0 without one)
    Private Function HTTPRequest(ByVal StrURL As String, ByVal StrOperation As String, Optional ByRef IntStatus As Integer = 0, Optional ByVal IntTimeout As Integer = 100000) As String
        IntStatus = 0

        Try
            ' The operation is added with "?", so StrURL must carry no query of its own:
            ' ".../RAPIER.exe" becomes ".../RAPIER.exe?op=sha1".
            Dim Request As Net.HttpWebRequest = CType(Net.WebRequest.Create(StrURL & "?op=" & StrOperation), Net.HttpWebRequest)
            ' The timeout is in milliseconds; the default of 100000 allows 100 seconds.
            Request.Timeout = IntTimeout

            Using Response As Net.HttpWebResponse = CType(Request.GetResponse(), Net.HttpWebResponse)
                ' The status is recorded on success too, so IntStatus is never left at 0 when an
                ' answer came.
                IntStatus = Response.StatusCode
                Using Reader As New IO.StreamReader(Response.GetResponseStream(), Text.Encoding.UTF8)
                    Return Reader.ReadToEnd()
                End Using
            End Using
        Catch ex As Net.WebException
            ' Error statuses such as 404 arrive as WebException. The status is recorded but the
            ' answer is Nothing, which is how HTTPExists tells "absent" from "unreachable".
            If TypeOf ex.Response Is Net.HttpWebResponse Then
                IntStatus = CType(ex.Response, Net.HttpWebResponse).StatusCode
            End If
            WriteLineToLogFile("Server request " & StrURL & "?op=" & StrOperation & " failed: " & ex.Message)
        Catch ex As Exception
            WriteLineToLogFile("Server request " & StrURL & "?op=" & StrOperation & " failed: " & ex.Message)
        End Try

        ' Nothing after any failure, timeouts included.
        Return Nothing
    End Function

    'The file UploadResultsZipFile sent last, named in the notice
    Private StrUploadedZipFile As String = ""

    Public Function UploadResultsZipFile(ByVal StrZipFile As String) As Boolean
        Try
            Using WC As New Net.WebClient
                ' WebClient.UploadFile posts the file to the upload URL.
                WC.UploadFile(StrUploadURL, NativePath(StrZipFile))
            End Using

            ' Set only on success, so SendEmail names the last file that was uploaded, or "" when
            ' none was.
            StrUploadedZipFile = StrZipFile
            WriteLineToLogFile("Uploaded " & StrZipFile & " to " & StrUploadURL)

            Return True
        Catch ex As Exception
            WriteLineToLogFile("Unable to upload " & StrZipFile & " to " & StrUploadURL & ": " & ex.Message)

            Return False
        End Try
    End Function

    Public Sub SendEmail(ByVal StrModulesIncluded As String)
        ' The body names the run (machine\date\time), its description, the uploaded zip and the
        ' modules list the caller passes.
        Dim StrBody As String = "RAPIER results were uploaded." & vbNewLine _
                                & "System: " & StrMachineNameDateTimeAtLaunch & vbNewLine _
                                & "Description: " & StrRAPIERRunDescription & vbNewLine _
                                & "Results file: " & StrUploadedZipFile & vbNewLine _
                                & "Modules included:" & vbNewLine & StrModulesIncluded

        Try
            Using Client As New Net.Mail.SmtpClient(StrSMTPServer, IntSMTPPort)
                ' A send failure is only logged; the caller is not told.
                Client.Send(StrEmailFrom, StrEmailTo, "RAPIER results uploaded from " & Environment.MachineName, StrBody)
            End Using

            WriteLineToLogFile("E-mail sent to " & StrEmailTo)
        Catch ex As Exception
            WriteLineToLogFile("Unable to send e-mail to " & StrEmailTo & " through " & StrSMTPServer & ": " & ex.Message)
        End Try
    End Sub

#End Region

#Region "Remote run"

    'A remote package is RAPIER.exe followed by a zip of the install to run there, the zip's length (8 bytes) and this
    Private Const StrRemotePackageMarker As String = "RAPIERPK"
    'The zip entry of a remote package that holds the remote command line
    Private Const StrRemoteOptionsEntry As String = "RemoteOptions.txt"

    'The command line of the RAPIER run on the remote system (read there by ReadCommandLine); it holds no password
    Public Function BuildRemoteCommandLineArguments(ByVal StrModules()() As String) As String
        ' For modules A and B, not interactive, with Normal priority, this builds /remote /nogui
        ' /modules:A,B /description:... /priority:Normal, each argument passed through
        ' FrmMain.QuoteArgument.
        Dim LstArguments As New List(Of String) From {"/remote"}
        Dim LstNames As New List(Of String)
        Dim StrModule() As String

        If BolRemoteRunInteractive = False Then
            LstArguments.Add("/nogui")
        End If

        For Each StrModule In StrModules
            LstNames.Add(StrModule(0))
        Next
        LstArguments.Add("/modules:" & Join(LstNames.ToArray(), ","))

        'The description box takes several lines, a command line one
        LstArguments.Add("/description:" & Replace(Replace(StrRAPIERRunDescription, vbCrLf, " "), vbLf, " "))

        ' Retain is passed on only together with a path.
        If BolRemoteResultsRetain = True And StrRemoteResultsPath <> "" Then
            LstArguments.Add("/retain:" & StrRemoteResultsPath)
        End If
        If BolForensicIntegrityCheck = True Then
            LstArguments.Add("/forensic")
        End If
        ' Priority is always passed, so the remote run uses this run's setting.
        LstArguments.Add("/priority:" & StrProcessPriority)
        If BolOnlineCheck = False Then
            LstArguments.Add("/noonlinecheck")
        End If

        Return Join(LstArguments.Select(AddressOf FrmMain.QuoteArgument).ToArray(), " ")
    End Function

    'The zip holds the files beside RAPIER.exe, tools, the given modules' folders and StrOptions
    Public Sub GenerateRemotePackage(ByVal StrModules()() As String, ByVal StrOptions As String)
        Dim StrModule() As String
        Dim StrModuleFolder As String

        Try
            ' The zip is built in memory first because its length must be written after it.
            Using MSZip As New IO.MemoryStream
                ' leaveOpen keeps MSZip usable after the archive is disposed. Disposing it writes
                ' the zip's central directory, so the zip is complete only after this Using ends.
                Using Zip As New IO.Compression.ZipArchive(MSZip, IO.Compression.ZipArchiveMode.Create, True)
                    ' Only the files directly beside RAPIER.exe are taken, so Results and the
                    ' modules not chosen stay out.
                    AddDirectoryToZip(Zip, StrRAPIERDirectory, "", IO.SearchOption.TopDirectoryOnly)
                    AddDirectoryToZip(Zip, StrToolsDirectory, "tools/", IO.SearchOption.AllDirectories)

                    For Each StrModule In StrModules
                        StrModuleFolder = ParentDirectory(StrModule(1))
                        ' The entry folder is the module folder's last name: ...\Modules\Collect
                        ' gives "Modules/Collect/".
                        AddDirectoryToZip(Zip, StrModuleFolder, "Modules/" & Mid(StrModuleFolder, Math.Max(InStrRev(StrModuleFolder, "\"), InStrRev(StrModuleFolder, "/")) + 1) & "/", IO.SearchOption.AllDirectories)
                    Next

                    ' The options entry sits at the zip's root, where RunRemotePackage looks for
                    ' it by full name.
                    Using SWOptions As New IO.StreamWriter(Zip.CreateEntry(StrRemoteOptionsEntry).Open())
                        SWOptions.Write(StrOptions)
                    End Using
                End Using

                DirectoryCreate(ParentDirectory(StrRAPIERRemoteEXEFile))

                Using FSPackage As IO.FileStream = IO.File.Create(NativePath(StrRAPIERRemoteEXEFile))
                    Dim BytProgram() As Byte = IO.File.ReadAllBytes(NativePath(StrRAPIERDirectory & "\RAPIER.exe"))
                    Dim BytMarker() As Byte = Text.Encoding.ASCII.GetBytes(StrRemotePackageMarker)

                    ' The layout is program bytes, zip, the zip length as 8 bytes, then the 8
                    ' ASCII marker bytes; RunRemotePackage finds the zip from the last 16 bytes.
                    FSPackage.Write(BytProgram, 0, BytProgram.Length)
                    MSZip.WriteTo(FSPackage)
                    FSPackage.Write(BitConverter.GetBytes(MSZip.Length), 0, 8)
                    FSPackage.Write(BytMarker, 0, BytMarker.Length)
                End Using
            End Using

            WriteLineToLogFile("RAPIER Remote package generated: " & StrRAPIERRemoteEXEFile)
        Catch ex As Exception
            WriteLineToLogFile("Unable to generate the RAPIER Remote package " & StrRAPIERRemoteEXEFile & ": " & ex.Message)
        End Try
    End Sub

    'Adds the files in a folder (or below it) to the zip, their entry names starting with StrEntryFolder
    Private Sub AddDirectoryToZip(ByVal Zip As IO.Compression.ZipArchive, ByVal StrDirectory As String, ByVal StrEntryFolder As String, ByVal SearchOption As IO.SearchOption)
        ' The full native path is trimmed of its trailing separator so that cutting Len + 2
        ' characters leaves each file's path below the folder. A folder that doesn't exist adds
        ' nothing.
        Dim StrBase As String = IO.Path.GetFullPath(NativePath(StrDirectory)).TrimEnd(IO.Path.DirectorySeparatorChar)
        Dim StrFile As String

        If IO.Directory.Exists(StrBase) Then
            For Each StrFile In IO.Directory.GetFiles(StrBase, "*", SearchOption)
                ' Base "/opt/R/tools" and file "/opt/R/tools/x/y.exe" give "x/y.exe", stored under
                ' "tools/" as "tools/x/y.exe".
                IO.Compression.ZipFileExtensions.CreateEntryFromFile(Zip, StrFile, StrEntryFolder & Mid(StrFile, Len(StrBase) + 2).Replace(IO.Path.DirectorySeparatorChar, "/"c))
            Next
        End If
    End Sub

    'A remote package unpacks into the folder of its name beside it and runs the RAPIER there; False for any other program
    Friend Function RunRemotePackage(ByVal StrProgramFile As String, ByRef IntExitCode As Integer) As Boolean
        ' Bytes 0 to 7 hold the zip length and bytes 8 to 15 the marker.
        Dim BytTrailer(15) As Byte
        Dim BytZip() As Byte
        Dim StrUnpackDirectory As String = IO.Path.Combine(IO.Path.GetDirectoryName(StrProgramFile), IO.Path.GetFileNameWithoutExtension(StrProgramFile))
        Dim StrOptions As String = ""
        Dim StrFile As String

        Using FSPackage As IO.FileStream = IO.File.OpenRead(StrProgramFile)
            ' A file shorter than the trailer can't be a package.
            If FSPackage.Length < BytTrailer.Length Then
                Return False
            End If
            FSPackage.Seek(-BytTrailer.Length, IO.SeekOrigin.End)
            FSPackage.Read(BytTrailer, 0, BytTrailer.Length)
            ' Without the marker at the end this is a plain RAPIER.exe, and the normal start goes
            ' on.
            If Text.Encoding.ASCII.GetString(BytTrailer, 8, 8) <> StrRemotePackageMarker Then
                Return False
            End If

            ' The zip starts its length plus 16 bytes before the end: a 5000-byte zip begins at
            ' offset -5016 from the end.
            FSPackage.Seek(-BytTrailer.Length - BitConverter.ToInt64(BytTrailer, 0), IO.SeekOrigin.End)
            ' CInt holds the zip to Int32 range; a longer length overflows.
            BytZip = New IO.BinaryReader(FSPackage).ReadBytes(CInt(BitConverter.ToInt64(BytTrailer, 0)))
        End Using

        Using Zip As New IO.Compression.ZipArchive(New IO.MemoryStream(BytZip))
            For Each Entry As IO.Compression.ZipArchiveEntry In Zip.Entries
                ' The options entry is read as the command line and not extracted.
                If Entry.FullName = StrRemoteOptionsEntry Then
                    Using SROptions As New IO.StreamReader(Entry.Open())
                        StrOptions = SROptions.ReadToEnd()
                    End Using
                ElseIf Entry.Name <> "" Then
                    StrFile = IO.Path.Combine(StrUnpackDirectory, Entry.FullName.Replace("/"c, IO.Path.DirectorySeparatorChar))
                    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(StrFile))
                    ' Overwriting lets the same package run again over an earlier unpack.
                    IO.Compression.ZipFileExtensions.ExtractToFile(Entry, StrFile, True)
                End If
            Next
        End Using

        ' The unpacked RAPIER.exe runs with the packed options and its window shown; its exit code
        ' becomes the package's.
        IntExitCode = RunExternalApplicationWait("""" & IO.Path.Combine(StrUnpackDirectory, "RAPIER.exe") & """ " & StrOptions, True, "")

        Return True
    End Function

    'Waits while the window stays responsive; -1 when the program can't be started. Only the program is logged: the
    'command line may hold a password
    Public Function RunExternalApplicationWait(ByVal StrCommandLine As String, ByVal BolShowWindow As Boolean, ByVal StrText As String) As Integer
        'The program ends at its closing quote, else with ".exe" (its folder may hold blanks), else at the first blank
        Dim IntProgramEnd As Integer = InStr(1, StrCommandLine & " ", ".exe ", CompareMethod.Text) + 3

        ' A quoted program ends at its closing quote: in "C:\A B\x.exe" /a that is position 14.
        ' Unquoted, C:\A B\x.exe /a finds ".exe " at 9, giving end 12.
        If StrCommandLine.StartsWith("""") Then
            IntProgramEnd = InStr(2, StrCommandLine & """", """")
        ElseIf IntProgramEnd = 3 Then
            IntProgramEnd = InStr(StrCommandLine & " ", " ") - 1
        End If

        ' Quotes are removed from the program part only; the rest of the line becomes the
        ' arguments.
        Dim StrProgram As String = Replace(Microsoft.VisualBasic.Left(StrCommandLine, IntProgramEnd), """", "")
        ' The arguments are converted to the platform's form, and the window shows or not as the
        ' caller asks.
        Dim PSI As New ProcessStartInfo(NativePath(StrProgram), NativeArguments(Mid(StrCommandLine, IntProgramEnd + 1))) With {
            .UseShellExecute = False, .CreateNoWindow = Not BolShowWindow}

        Try
            WriteLineToLogFile("Starting " & StrProgram)

            Using ProcApplication As Process = Process.Start(PSI)
                ' The program name alone goes to WaitForExitResponsive, so its log line holds no
                ' arguments.
                Return WaitForExitResponsive(ProcApplication, StrProgram)
            End Using
        Catch ex As Exception
            'The exception's message may quote the whole command line
            WriteLineToLogFile("Unable to run " & StrProgram)

            Return -1
        End Try
    End Function

    'The arguments of a command line, split as Windows programs split them
    Friend Function SplitWindowsCommandLine(ByVal StrCommandLine As String) As String()
        Dim LstArguments As New List(Of String)
        Dim SBArgument As New Text.StringBuilder
        Dim BolInArgument As Boolean = False
        Dim BolInQuotes As Boolean = False
        Dim IntBackslashes As Integer = 0

        ' The added blank flushes the last argument.
        For Each ChrNext As Char In StrCommandLine & " "
            ' Backslashes are counted and held back, since what they mean depends on whether a
            ' quote follows.
            If ChrNext = "\"c Then
                IntBackslashes = IntBackslashes + 1
                BolInArgument = True
                Continue For
            End If

            If ChrNext = """"c Then
                'Backslashes before a quote are halved; an odd one out makes the quote part of the argument
                SBArgument.Append("\"c, IntBackslashes \ 2)
                ' Two backslashes before a quote give one "\" and the quote toggles quoting; three
                ' give "\" and a literal quote, so d\"e reads as d"e.
                If IntBackslashes Mod 2 = 1 Then
                    SBArgument.Append(""""c)
                Else
                    BolInQuotes = Not BolInQuotes
                End If
                BolInArgument = True
            Else
                ' Backslashes not followed by a quote are literal, so C:\A keeps its "\".
                SBArgument.Append("\"c, IntBackslashes)
                If (ChrNext = " "c Or ChrNext = ControlChars.Tab) And Not BolInQuotes Then
                    ' Quotes mark an argument as started, so "" between blanks yields an empty
                    ' argument: a "" b gives a, "", b.
                    If BolInArgument Then
                        LstArguments.Add(SBArgument.ToString())
                    End If
                    SBArgument.Clear()
                    BolInArgument = False
                Else
                    SBArgument.Append(ChrNext)
                    BolInArgument = True
                End If
            End If
            ' The count restarts after every character that is not a backslash.
            IntBackslashes = 0
        Next

        Return LstArguments.ToArray()
    End Function

    'Process arguments in the platform's form: elsewhere than on Windows, Mono splits them by shell rules
    Private Function NativeArguments(ByVal StrArguments As String) As String
        ' Windows receives the line unchanged.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Return StrArguments
        End If

        ' Elsewhere each argument is wrapped in double quotes with "\" and the quote escaped: the
        ' Windows argument /description:"x y" becomes "/description:x y".
        Return Join(SplitWindowsCommandLine(StrArguments).Select(Function(StrArgument) """" & StrArgument.Replace("\", "\\").Replace("""", "\""") & """").ToArray(), " ")
    End Function

#End Region

End Module
End Namespace
