Imports System.IO

''' <summary>The rules the jobs rest on: module descriptors, command line, paths, snapshot differences.</summary>
Public Class RuleTests

    ''' <summary>
    ''' 10_first has no Name line, so its folder name is used. Its keys are matched without regard
    ''' to case and trimmed of spaces, the ";" line is ignored, and only the first "=" splits a
    ''' line. 05_NoDescriptor has no descriptor and 30_NoScript has no Script line, and the count of
    ''' two shows both are left out. Calling BuildModuleList twice checks that the second call
    ''' replaces the list rather than adding to it.
    ''' </summary>
    <Fact>
    Public Sub BuildModuleList_ReadsDescriptorsInFolderNameOrderAndSkipsFoldersWithoutOne()
        Dim Install As New TestInstall
        Install.AddModule("20_Second", "echo", "Name=Second", "Script=run.sh", "Speed=Slow", "Description=Second one", "RequiredFiles=a.txt, b.txt")
        Install.AddModule("10_first", "echo", "; a comment", "  script = run.sh  ", "SPEED=Fast", "Config=setup.sh", "Description=Uses = signs")
        Install.AddModule("30_NoScript", "echo", "Name=NoScript", "Speed=Fast")
        Directory.CreateDirectory(Path.Combine(Install.Folder, "Modules", "05_NoDescriptor"))

        BuildModuleList()
        BuildModuleList()

        Assert.Equal(2, ArrModules.Length)
        ' Folder-name order puts 10_first first. The fields are name, script path, speed,
        ' description, config and required files, with an empty string for each one not given.
        Assert.Equal({"10_first", StrModuleDirectory & "\10_first\run.sh", "Fast", "Uses = signs", "setup.sh", ""}, ArrModules(0))
        Assert.Equal({"Second", StrModuleDirectory & "\20_Second\run.sh", "Slow", "Second one", "", "a.txt, b.txt"}, ArrModules(1))
    End Sub

    ''' <summary>
    ''' True only when the script and every comma-separated required entry exist; "data" is a
    ''' folder, so a directory counts as present.
    ''' </summary>
    <Theory>
    <InlineData("run.sh", "tool.bin, data", True)>
    <InlineData("run.sh", "tool.bin, absent.bin", False)>
    <InlineData("absent.sh", "", False)>
    Public Sub ValidateModuleRequiredFiles_NeedsTheScriptAndEachRequiredFile(ByVal StrScript As String, ByVal StrRequired As String, ByVal BolExpected As Boolean)
        Dim Install As New TestInstall
        Dim StrFolder As String = Install.AddModule("Tool", "echo", "Script=" & StrScript, "RequiredFiles=" & StrRequired)
        File.WriteAllText(Path.Combine(StrFolder, "tool.bin"), "")
        Directory.CreateDirectory(Path.Combine(StrFolder, "data"))

        ' The module folder is passed in the program's backslash form.
        Assert.Equal(BolExpected, ValidateModuleRequiredFiles(StrModuleDirectory & "\Tool"))
    End Sub

    ''' <summary>
    ''' Each row resets the globals, parses, then joins GUI, online check, select mode, module list,
    ''' description, description-required and auto-update mode. Row three shows "fast" normalised to
    ''' "Fast" and the update mode lower-cased. Row four keeps everything after the first colon as
    ''' the description, while the next word and the unknown switch change nothing.
    ''' </summary>
    <Theory>
    <InlineData("", "True|True||||False|")>
    <InlineData("/nogui /noonlinecheck /descriptionrequired", "False|False||||True|")>
    <InlineData("/select:fast /modules:Disk,Uname /autoupdate:CheckOnly", "True|True|Fast|Disk,Uname||False|checkonly")>
    <InlineData("/description:Before:the:audit updated /unknown", "True|True|||Before:the:audit|False|")>
    Public Sub ReadCommandLine_SetsTheGlobals(ByVal StrArguments As String, ByVal StrExpected As String)
        SetStartupValues(Path.GetTempPath())

        ReadCommandLine(StrArguments.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))

        Assert.Equal(StrExpected, String.Join("|", BolEnableGUI, BolOnlineCheck, StrSelectMode,
                                              If(ArrModulesIncludedList Is Nothing, "", String.Join(",", ArrModulesIncludedList)),
                                              StrRAPIERRunDescription, BolRAPIERRunDescriptionRequired, StrAutoUpdateMode))
    End Sub

    ''' <summary>
    ''' The trailing backslash on the install folder must not be doubled before "Results".
    ''' </summary>
    <Fact>
    Public Sub SetStartupValues_PutsThisRunThreeLevelsBelowResultsAndTheZipBesideThem()
        SetStartupValues("C:\Tools\RAPIER\")

        ' The stamp has three backslash-separated parts, the machine name first; the log folder
        ' nests all three, and the zip joins them with "-".
        Dim StrStamp() As String = StrMachineNameDateTimeAtLaunch.Split("\"c)
        Assert.Equal(3, StrStamp.Length)
        Assert.Equal(Environment.MachineName, StrStamp(0))
        Assert.Equal("C:\Tools\RAPIER\Results\" & String.Join("\", StrStamp), StrLogDirectory)
        Assert.Equal(StrLogDirectory & "\RAPIER.log", StrRAPIERLogFile)
        Assert.Equal("C:\Tools\RAPIER\Results\" & String.Join("-", StrStamp) & ".zip", StrRAPIERZipFile)
        Assert.Empty(ArrModules)
    End Sub

    ''' <summary>
    ''' Entries are matched by path, the first tab field, and "#" header lines are ignored. Here
    ''' /kept matches exactly, /grown differs, /new is only in Post and /gone only in Pre. The
    ''' report lists changed, then added, then removed entries, and ends with the counts.
    ''' </summary>
    <Fact>
    Public Sub DiffForensicSnapshots_ReportsAddedRemovedAndChangedFiles()
        Dim Install As New TestInstall
        Dim StrForensic As String = Path.Combine(Install.RunFolder, "ForensicIntegrity")
        Directory.CreateDirectory(StrForensic)
        File.WriteAllLines(Path.Combine(StrForensic, "Pre.txt"),
                           {"# Pre", "/kept" & vbTab & "1" & vbTab & "2026-01-01 00:00:00", "/gone" & vbTab & "2" & vbTab & "2026-01-01 00:00:00", "/grown" & vbTab & "3" & vbTab & "2026-01-01 00:00:00"})
        File.WriteAllLines(Path.Combine(StrForensic, "Post.txt"),
                           {"# Post", "/kept" & vbTab & "1" & vbTab & "2026-01-01 00:00:00", "/grown" & vbTab & "4" & vbTab & "2026-01-01 00:00:05", "/new" & vbTab & "5" & vbTab & "2026-01-01 00:00:06"})
        ' The module time is written into the report's second line.
        LngTotalExecutionSeconds = 7

        DiffForensicSnapshots()

        Assert.Equal({"RAPIER Forensic Integrity Report",
                      "Total Module Execution Time: 7 seconds",
                      "Changed: /grown" & vbTab & "3" & vbTab & "2026-01-01 00:00:00 -> 4" & vbTab & "2026-01-01 00:00:05",
                      "Added: /new" & vbTab & "5" & vbTab & "2026-01-01 00:00:06",
                      "Removed: /gone" & vbTab & "2" & vbTab & "2026-01-01 00:00:00",
                      "1 added, 1 removed, 1 changed"}, File.ReadAllLines(Path.Combine(StrForensic, "Report.txt")))
    End Sub

End Class
