''' ------------------------------------------------------------------------------------------------
''' <summary>
'''     Checks whether file names, property names and values, and configuration names can be taken
'''     over as they are (EXPERIENCE). Each check returns the Error_Flag, 0 when the text passes and
'''     1 when it does not, and sets the Comment: empty when it passes, else every problem found,
'''     joined by ", ". The rules:
'''     1. A name is not empty and neither starts nor ends with a blank; for a file name this holds
'''        for the name without its extension.
'''     2. A name holds none of \ / : * ? " &lt; &gt; | ; and no control character (tab, line break).
'''     3. A property value holds no control character and has at most 1024 characters, the size of
'''        the database's VariableValue column.
''' </summary>
''' ------------------------------------------------------------------------------------------------
Public Class EXPERIENCE

    Private Const ForbiddenCharacters As String = "\/:*?""<>|;"
    Private Const MaxValueLength As Integer = 1024

    Public Shared Function FilenameCheck(ByVal filename As String, ByRef comment As String) As Integer
        Dim problems As New List(Of String)
        CheckBlanks(System.IO.Path.GetFileNameWithoutExtension(filename), problems)
        CheckCharacters(filename, problems)
        Return Result(problems, comment)
    End Function

    Public Shared Function FilePropertyCheck(ByVal name As String, ByVal value As String, ByRef result As String) As Integer
        Dim problems As New List(Of String)
        CheckBlanks(name, problems)
        CheckCharacters(name, problems)
        If value IsNot Nothing Then
            If value.Any(Function(c) Char.IsControl(c)) Then problems.Add("value holds a control character")
            If value.Length > MaxValueLength Then problems.Add("value longer than " & MaxValueLength & " characters")
        End If
        Return EXPERIENCE.Result(problems, result)
    End Function

    Public Shared Function ConfigurationCheck(ByVal name As String, ByRef result As String) As Integer
        Dim problems As New List(Of String)
        CheckBlanks(name, problems)
        CheckCharacters(name, problems)
        Return EXPERIENCE.Result(problems, result)
    End Function

    ''' <summary>Rule 1.</summary>
    Private Shared Sub CheckBlanks(ByVal name As String, ByVal problems As List(Of String))
        If name Is Nothing OrElse name.Trim().Length = 0 Then
            problems.Add("empty name")
        ElseIf name.Trim().Length <> name.Length Then
            problems.Add("leading or trailing blank")
        End If
    End Sub

    ''' <summary>Rule 2.</summary>
    Private Shared Sub CheckCharacters(ByVal name As String, ByVal problems As List(Of String))
        If name Is Nothing Then Exit Sub
        For Each c As Char In name.Distinct()
            If ForbiddenCharacters.Contains(c) Then problems.Add("forbidden character '" & c & "'")
            If Char.IsControl(c) Then problems.Add("control character " & AscW(c))
        Next
    End Sub

    Private Shared Function Result(ByVal problems As List(Of String), ByRef comment As String) As Integer
        comment = String.Join(", ", problems)
        Return If(problems.Count = 0, 0, 1)
    End Function

End Class
