<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Namespace DiskBench
''' <summary>
''' Fresh folders for the tests' files, and the main window as the program creates it.
''' </summary>
Friend Module TestFiles

    Friend Function NewFolder() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "DiskBenchTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    Friend Function ShowMain() As frmMain
        Dim objMain As New frmMain(New Application())
        objMain.Show()
        Return objMain
    End Function

End Module
End Namespace
