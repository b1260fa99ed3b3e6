Namespace DiskBench
''' <summary>
''' COPYFILE and COPYDIR end the process with End, so they run the built DiskBench.exe.
''' </summary>
Public Class CommandLineTests

    Private Sub RunDiskBench(ByVal ParamArray p_strArguments() As String)
        Dim strExe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DiskBench.exe")
        Dim objStart As New Diagnostics.ProcessStartInfo("mono", """" & strExe & """ """ & String.Join(""" """, p_strArguments) & """")
        objStart.UseShellExecute = False
        objStart.EnvironmentVariables("MONO_IOMAP") = "all"
        Using objProcess As Diagnostics.Process = Diagnostics.Process.Start(objStart)
            Assert.True(objProcess.WaitForExit(60000), "DiskBench did not end")
        End Using
    End Sub

    <Fact>
    Public Sub CopyFileLogsTheCopyToOutput()
        Dim strFolder As String = NewFolder()
        Dim strSource As String = Path.Combine(strFolder, "source.bin")
        File.WriteAllBytes(strSource, New Byte(4999) {})
        RunDiskBench("/COPYFILE", "/SOURCE=" & strSource, "/DESTINATION=" & strFolder & "\copy.bin", "/OUTPUT=" & strFolder & "\log\copy.log")
        Dim strLog As String = File.ReadAllText(Path.Combine(strFolder, "log", "copy.log"))
        Assert.Contains("Copy " & strSource & " to " & strFolder & "\copy.bin", strLog)
        Assert.Contains("  Size: 5000" & Environment.NewLine, strLog)
        Assert.Contains("  Transfer Rate: ", strLog)
        ' The command line always kills the copy after timing it.
        Assert.False(File.Exists(Path.Combine(strFolder, "copy.bin")))
    End Sub

    <Fact>
    Public Sub CopyDirCopiesTheTreeAndLogsItsTotals()
        Dim strFolder As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(strFolder, "source", "sub"))
        File.WriteAllText(Path.Combine(strFolder, "source", "top.txt"), "abc")
        File.WriteAllText(Path.Combine(strFolder, "source", "sub", "inner.txt"), "defgh")
        RunDiskBench("/copydir", "/source=" & strFolder & "\source", "/destination=" & strFolder & "\copy", "/output=" & strFolder & "\dir.log")
        Dim strLog As String = File.ReadAllText(Path.Combine(strFolder, "dir.log"))
        Assert.Contains("  Files copied: 2" & Environment.NewLine, strLog)
        Assert.Contains("  Total size: 8" & Environment.NewLine, strLog)
        Assert.Equal("defgh", File.ReadAllText(Path.Combine(strFolder, "copy", "sub", "inner.txt")))
        Assert.Equal("abc", File.ReadAllText(Path.Combine(strFolder, "copy", "top.txt")))
    End Sub

    <Fact>
    Public Sub BenchLinesFromTheCommandLineThreadReachTheWindow()
        Using objMain As frmMain = ShowMain()
            Dim objError As Exception = Nothing
            Dim objThread As New Threading.Thread(Sub()
                                                      Try
                                                          objMain.AddText("Copy File Bench started...")
                                                          objMain.UpdateStatusBar("Copy")
                                                      Catch ex As Exception
                                                          objError = ex
                                                      End Try
                                                  End Sub)
            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = True
            Try
                objThread.Start()
                While objThread.IsAlive
                    System.Windows.Forms.Application.DoEvents()
                End While
            Finally
                System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
            End Try
            Assert.Null(objError)
            Assert.Contains("Copy File Bench started...", objMain.txtOutput.Text)
            Assert.Equal("Copy", objMain.sbInfo.Panels(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub ArgumentsMatchInAnyCaseAndKeepEqualSignsInValues()
        Dim objHandler As New ArgumentHandler(New String() {"/copyFile", "Source=C:\a=b.txt", "/OUTPUT="})
        Assert.True(objHandler.CheckArgumentKey("COPYFILE"))
        Assert.Equal("", objHandler.GetArgumentKey("CopyFile").ArgumentValue)
        Assert.Equal("C:\a=b.txt", objHandler.GetArgumentKey("SOURCE").ArgumentValue)
        Assert.Equal("", objHandler.GetArgumentKey("output").ArgumentValue)
        Assert.False(objHandler.CheckArgumentKey("DESTINATION"))
        Assert.Null(objHandler.GetArgumentKey("DESTINATION"))
    End Sub

End Class
End Namespace
