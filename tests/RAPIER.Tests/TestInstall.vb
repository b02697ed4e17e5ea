Imports System.IO
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>A RAPIER install in a new temporary folder, with the modules a test writes into it.</summary>
Friend Class TestInstall
    Public ReadOnly Folder As String

    Public Sub New()
        Folder = Path.Combine(Path.GetTempPath(), "RAPIER.Tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        SetStartupValues(Folder)
        BolOnlineCheck = False
    End Sub

    ''' <summary>Writes Modules\folder\module.ini with the given lines and the module's run.sh.</summary>
    Public Function AddModule(ByVal StrFolder As String, ByVal StrScriptBody As String, ByVal ParamArray StrDescriptorLines() As String) As String
        Dim StrModuleFolder As String = Path.Combine(Folder, "Modules", StrFolder)
        Directory.CreateDirectory(StrModuleFolder)
        File.WriteAllLines(Path.Combine(StrModuleFolder, "module.ini"), StrDescriptorLines)
        File.WriteAllText(Path.Combine(StrModuleFolder, "run.sh"), StrScriptBody & vbLf)
        Return StrModuleFolder
    End Function

    Public Function AddModule(ByVal StrName As String, ByVal StrSpeed As String, Optional ByVal StrScriptBody As String = "echo ran > out.txt") As String
        Return AddModule(StrName, StrScriptBody, "Name=" & StrName, "Script=run.sh", "Speed=" & StrSpeed, "Description=" & StrName & " module")
    End Function

    ''' <summary>This run's folder in the platform's form.</summary>
    Public ReadOnly Property RunFolder As String
        Get
            Return StrLogDirectory.Replace("\"c, Path.DirectorySeparatorChar)
        End Get
    End Property

    Public Function Log() As String
        Return File.ReadAllText(StrRAPIERLogFile)
    End Function
End Class

''' <summary>
''' Runs a test body on its own STA thread, as the program's UI thread. A timer on that thread
''' answers each message box as a user would (recording "caption: text" and pressing its button)
''' and calls OnTick, which a test uses to act inside dialogs and during runs.
''' </summary>
Friend Class UserSession
    Public ReadOnly Dialogs As New List(Of String)
    Public OnTick As Action = Nothing

    Public Shared Function Run(ByVal Body As Action(Of UserSession)) As UserSession
        Dim Session As New UserSession
        Dim Failure As Exception = Nothing
        Dim UIThread As New Thread(
            Sub()
                'A timer only starts on a thread that already has its message queue
                Application.DoEvents()
                Dim Answerer As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler Answerer.Tick, AddressOf Session.Answer
                Answerer.Start()
                Try
                    Body(Session)
                Catch ex As Exception
                    Failure = ex
                Finally
                    Answerer.Stop()
                    For Each OpenForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                        OpenForm.Dispose()
                    Next
                    'Hands the closed windows' removal to the display before the thread ends
                    Application.DoEvents()
                End Try
            End Sub)

        UIThread.SetApartmentState(ApartmentState.STA)
        UIThread.Start()
        If Not UIThread.Join(TimeSpan.FromMinutes(2)) Then
            Throw New TimeoutException("The program did not finish: " & String.Join(" | ", Session.Dialogs))
        End If
        If Failure IsNot Nothing Then
            Throw New Exception("The program failed", Failure)
        End If

        Return Session
    End Function

    ''' <summary>Shows FrmMain as the start does; its Load imports the modules.</summary>
    Public Function StartMainForm() As FrmMain
        Dim Main As New FrmMain
        Main.Show()
        Return Main
    End Function

    Public Function DialogsText() As String
        Return String.Join(" | ", Dialogs)
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        If OnTick IsNot Nothing Then
            OnTick()
        End If

        For Each OpenForm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If OpenForm.GetType().Name = "MessageBoxForm" Then
                Dialogs.Add(OpenForm.Text & ": " & MessageText(OpenForm))
                OpenForm.Close()
            End If
        Next
    End Sub

    'The message box keeps its text in a private field
    Private Shared Function MessageText(ByVal Box As Form) As String
        Dim LstTexts As New List(Of String)
        For Each Field As Reflection.FieldInfo In Box.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If Field.FieldType Is GetType(String) AndAlso Field.GetValue(Box) IsNot Nothing Then
                LstTexts.Add(CStr(Field.GetValue(Box)))
            End If
        Next
        Return String.Join(" ", LstTexts)
    End Function
End Class
