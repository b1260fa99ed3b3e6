Namespace DiskBench
''' <summary>
''' The backslash path rules of StringUtilities, through Logger and FileTree.
''' </summary>
Public Class PathRuleTests

    <Fact>
    Public Sub LoggerWritesToTheFolderNameAndExtensionOfItsPath()
        Dim strFolder As String = NewFolder()
        Dim objLog As New Logger(strFolder & "\logs\Run.txt", False, False)
        objLog.AddEntry("first line")
        objLog.Dispose()
        Assert.Equal("first line" & Environment.NewLine, File.ReadAllText(Path.Combine(strFolder, "logs", "Run.txt")))
    End Sub

    <Fact>
    Public Sub FileTreeRefusesADestinationInsideTheSourceInAnyCaseButNotASibling()
        Dim strSource As String = Path.Combine(NewFolder(), "Source")
        Directory.CreateDirectory(strSource)
        File.WriteAllText(Path.Combine(strSource, "a.txt"), "a")
        Dim strDestination As String = strSource.Substring(0, strSource.Length - 6) & "SOURCE\inside"
        Assert.False(New FileTree(strSource, strDestination, False).CopyTree())
        Assert.False(Directory.Exists(strSource.Substring(0, strSource.Length - 6) & "SOURCE"))

        Assert.True(New FileTree(strSource, strSource & "-copy", False).CopyTree())
        Assert.Equal("a", File.ReadAllText(Path.Combine(strSource & "-copy", "a.txt")))
    End Sub

End Class
End Namespace
