''' <summary>
''' Reads an INI file such as an Internet Shortcut: "[section]" lines and "key=value" lines,
''' names matched without regard to case.
''' </summary>
Friend Class IniFile
    Private ReadOnly _path As String

    Public Sub New(ByVal path As String)
        _path = path
    End Sub

    ''' <summary>The value of the key in the section, or Nothing when the file has none.</summary>
    Public Function ReadString(ByVal section As String, ByVal key As String) As String
        Dim inSection As Boolean = False
        For Each line As String In System.IO.File.ReadAllLines(_path)
            line = line.Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                inSection = String.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
            ElseIf inSection AndAlso line.IndexOf("="c) > 0 Then
                Dim separator As Integer = line.IndexOf("="c)
                If String.Equals(line.Substring(0, separator).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    Return line.Substring(separator + 1).Trim()
                End If
            End If
        Next
        Return Nothing
    End Function
End Class
