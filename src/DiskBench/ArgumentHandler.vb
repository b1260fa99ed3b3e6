Namespace DiskBench
''' <summary>
''' Holds the command line as one Argument a word. A word is /NAME or /NAME=value, the slash may
''' be left out, and the value is the text after the first "=". Names compare in any case.
''' </summary>
Friend Class ArgumentHandler

#Region "Private Members"

    Private m_dicArguments As New Dictionary(Of String, Argument)

#End Region

#Region "Public Methods"

    '/// <summary>Constructor</summary>
    Public Sub New(ByVal p_strWords() As String)
        For Each strWord As String In p_strWords
            Dim strValue As String = ""
            Dim intPos As Integer = InStr(strWord, "=")
            If intPos > 0 Then
                strValue = Mid(strWord, intPos + 1)
                strWord = Left(strWord, intPos - 1)
            End If
            If strWord.StartsWith("/") Then
                strWord = Mid(strWord, 2)
            End If
            Dim objArgument As Argument = New Argument(strWord, strValue)
            m_dicArguments(objArgument.ArgumentName) = objArgument
        Next
    End Sub

    '/// <summary>Whether the argument was given.</summary>
    Public Function CheckArgumentKey(ByVal p_strName As String) As Boolean
        Return m_dicArguments.ContainsKey(UCase(p_strName))
    End Function

    '/// <summary>The argument, or Nothing when it was not given.</summary>
    Public Function GetArgumentKey(ByVal p_strName As String) As Argument
        Dim objArgument As Argument = Nothing
        m_dicArguments.TryGetValue(UCase(p_strName), objArgument)
        Return objArgument
    End Function

#End Region

End Class
End Namespace
