Namespace DiskBench
''' <summary>
''' Path and text helpers. The backslash is the path separator.
''' </summary>
Friend Class StringUtilities

    '/// <summary>The folder part with its trailing backslash; "" when there is no backslash.</summary>
    Public Function ExtractPath(ByVal p_strPath As String) As String
        Dim intPos As Integer = InStrRev(p_strPath, "\")
        If intPos > 0 Then
            Return Left(p_strPath, intPos)
        Else
            Return ""
        End If
    End Function

    '/// <summary>The part after the last backslash.</summary>
    Public Function ExtractFilename(ByVal p_strPath As String) As String
        Return Mid(p_strPath, InStrRev(p_strPath, "\") + 1)
    End Function

    '/// <summary>The text after the last dot of the file name, without the dot.</summary>
    Public Function ExtractExtension(ByVal p_strName As String) As String
        Dim strName As String = ExtractFilename(p_strName)
        Dim intPos As Integer = InStrRev(strName, ".")
        If intPos > 0 Then
            Return Mid(strName, intPos + 1)
        Else
            Return ""
        End If
    End Function

    '/// <summary>The text without p_strTrim at its end, when it ends with it.</summary>
    Public Function RTrimText(ByVal p_strText As String, ByVal p_strTrim As String, ByVal p_blnCaseSensitive As Boolean) As String
        Dim enmCompare As StringComparison = StringComparison.OrdinalIgnoreCase
        If p_blnCaseSensitive Then
            enmCompare = StringComparison.Ordinal
        End If
        If p_strTrim <> "" AndAlso p_strText.EndsWith(p_strTrim, enmCompare) Then
            Return Left(p_strText, Len(p_strText) - Len(p_strTrim))
        Else
            Return p_strText
        End If
    End Function

    '/// <summary>The path with a trailing backslash.</summary>
    Public Function CheckPathEnding(ByVal p_strPath As String) As String
        If p_strPath.EndsWith("\") Then
            Return p_strPath
        Else
            Return p_strPath & "\"
        End If
    End Function

    '/// <summary>The path without trailing backslashes.</summary>
    Public Function RemovePathEnding(ByVal p_strPath As String) As String
        Return p_strPath.TrimEnd("\"c)
    End Function

    '/// <summary>Whether the text begins with p_strStart, ignoring case as Windows paths do.</summary>
    Public Function StartsWith(ByVal p_strText As String, ByVal p_strStart As String) As Boolean
        Return p_strText.StartsWith(p_strStart, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
End Namespace
