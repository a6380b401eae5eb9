''' <summary>
''' Settings file in the usual INI text: [Section] lines and key=value lines. The file is read
''' once, when the IniFile is made, and every WriteString reaches the file at once, keeping all
''' other lines.
''' </summary>
Public Class IniFile
    Private ReadOnly path As String
    Private ReadOnly lines As New List(Of String)

    Public Sub New(ByVal path As String)
        Me.path = path
        If File.Exists(path) Then lines.AddRange(File.ReadAllLines(path))
    End Sub

    ''' <summary>
    ''' Returns the default when the file, section or key is missing. One pair of surrounding
    ''' quotes (", ' or Chr(0)) is removed, as WriteIniFile wraps each macro in one.
    ''' </summary>
    Public Function GetString(ByVal section As String, ByVal key As String, ByVal [default] As String) As String
        Dim index As Integer = FindKey(section, key, Nothing)
        If index < 0 Then Return [default]
        Dim value As String = lines(index).Substring(lines(index).IndexOf("=") + 1).Trim()
        If value.Length >= 2 AndAlso value(0) = value(value.Length - 1) AndAlso (value(0) = Chr(34) Or value(0) = Chr(39) Or value(0) = Chr(0)) Then
            value = value.Substring(1, value.Length - 2)
        End If
        Return value
    End Function

    Public Function GetInteger(ByVal section As String, ByVal key As String, ByVal [default] As Integer) As Integer
        Dim result As Integer
        If Integer.TryParse(GetString(section, key, ""), result) Then Return result
        Return [default]
    End Function

    ''' <summary>
    ''' Replaces the key's line, or adds the key at the end of its section, or adds the section at
    ''' the end of the file.
    ''' </summary>
    Public Sub WriteString(ByVal section As String, ByVal key As String, ByVal value As String)
        Dim sectionEnd As Integer
        Dim index As Integer = FindKey(section, key, sectionEnd)
        If index >= 0 Then
            lines(index) = key & "=" & value
        ElseIf sectionEnd >= 0 Then
            lines.Insert(sectionEnd, key & "=" & value)
        Else
            lines.Add("[" & section & "]")
            lines.Add(key & "=" & value)
        End If
        File.WriteAllLines(path, lines.ToArray())
    End Sub

    ''' <summary>
    ''' Returns the line of the key in the section, or -1. sectionEnd is the line after the
    ''' section's last non-blank line, or -1 when the section is missing. Names ignore case.
    ''' </summary>
    Private Function FindKey(ByVal section As String, ByVal key As String, ByRef sectionEnd As Integer) As Integer
        Dim inSection As Boolean = False
        sectionEnd = -1
        For i As Integer = 0 To lines.Count - 1
            Dim line As String = lines(i).Trim()
            If line.StartsWith("[") Then
                inSection = String.Equals(line.Trim("["c, "]"c), section, StringComparison.OrdinalIgnoreCase)
                If inSection Then sectionEnd = i + 1
            ElseIf inSection AndAlso line <> "" Then
                sectionEnd = i + 1
                Dim equals As Integer = line.IndexOf("=")
                If equals > 0 AndAlso String.Equals(line.Substring(0, equals).Trim(), key, StringComparison.OrdinalIgnoreCase) Then Return i
            End If
        Next
        Return -1
    End Function
End Class
