' Stand-in for the CommandLineParse library that L3Sniffer imports: a replacement written from its
' callers, with only the members they use.

Public Enum CommandTypeEnum
    Switch
    Value
    [String]
End Enum

Public Class CommandLineEntry
    Public CommandType As CommandTypeEnum
    Friend Name As String
    Public HasValue As Boolean
    Public Value As String
    Public Required As Boolean
    ' The entry that must come right before this one (a value bound to its switch).
    Public MustFollowEntry As CommandLineEntry
    ' The kind of entry that must come right before this one; Nothing means any.
    Public MustFollow As Nullable(Of CommandTypeEnum)
End Class

Public Class CommandLineParser
    Private ReadOnly StrCommandLine As String
    Public ReadOnly Entries As New List(Of CommandLineEntry)
    Public ReadOnly Errors As New List(Of String)

    Public Sub New(ByVal CommandLine As String)
        StrCommandLine = CommandLine
    End Sub

    Public Function CreateEntry(ByVal CommandType As CommandTypeEnum, Optional ByVal Name As String = "") As CommandLineEntry
        Dim entry As New CommandLineEntry
        entry.CommandType = CommandType
        entry.Name = Name
        Return entry
    End Function

    ' Matches each token of the command line to an entry: "-x" or "/x" to the switch named x, any
    ' other token to the first free value entry allowed to follow the token before it. Returns
    ' False with a reason in Errors for each token that fits no entry and each required entry
    ' left without a value.
    Public Function Parse() As Boolean
        Dim previous As CommandLineEntry = Nothing
        For Each entry As CommandLineEntry In Entries
            entry.HasValue = False
            entry.Value = Nothing
        Next
        For Each token As String In Tokens(StrCommandLine)
            Dim found As CommandLineEntry = Nothing
            If token.Length > 1 Then
                found = Entries.Find(Function(e) e.CommandType = CommandTypeEnum.Switch AndAlso
                                         String.Equals(e.Name, token.Substring(1), StringComparison.OrdinalIgnoreCase))
            End If
            ' "/" also starts an absolute path, so only a "/" token naming a switch is one.
            If token.Length > 1 AndAlso (token.StartsWith("-") OrElse (token.StartsWith("/") AndAlso found IsNot Nothing)) Then
                If found Is Nothing Then
                    Errors.Add("Unknown switch " & token)
                Else
                    found.Value = found.Name
                End If
            Else
                found = Entries.Find(Function(e) e.CommandType <> CommandTypeEnum.Switch AndAlso Not e.HasValue AndAlso
                                         (e.MustFollowEntry Is Nothing OrElse e.MustFollowEntry Is previous) AndAlso
                                         (Not e.MustFollow.HasValue OrElse (previous IsNot Nothing AndAlso previous.CommandType = e.MustFollow.Value)))
                If found Is Nothing Then
                    If previous Is Nothing Then
                        Errors.Add("Value " & token & " does not follow a switch")
                    Else
                        Errors.Add("Value " & token & " is not expected after " & If(previous.CommandType = CommandTypeEnum.Switch, "-" & previous.Name, previous.Value))
                    End If
                Else
                    found.Value = token
                End If
            End If
            If found IsNot Nothing Then found.HasValue = True
            previous = found
        Next
        For Each entry As CommandLineEntry In Entries
            If entry.Required AndAlso Not entry.HasValue Then
                Errors.Add("Missing required " & If(entry.CommandType = CommandTypeEnum.Switch, "switch -" & entry.Name, "value"))
            End If
        Next
        Return Errors.Count = 0
    End Function

    ' Splits on blanks; a quoted part stays in one token with its quotes.
    Private Shared Function Tokens(ByVal CommandLine As String) As List(Of String)
        Dim result As New List(Of String)
        Dim current As New System.Text.StringBuilder
        Dim quoted As Boolean = False
        For Each c As Char In If(CommandLine, "")
            If c = """"c Then quoted = Not quoted
            If Char.IsWhiteSpace(c) AndAlso Not quoted Then
                If current.Length > 0 Then result.Add(current.ToString())
                current.Clear()
            Else
                current.Append(c)
            End If
        Next
        If current.Length > 0 Then result.Add(current.ToString())
        Return result
    End Function
End Class
