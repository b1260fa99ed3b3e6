Namespace DiskBench
''' <summary>
''' Each tab's Start Bench, clicked on the main window as a user would.
''' </summary>
Public Class BenchTabTests

    <Fact>
    Public Sub CopyFileTabCopiesAndKillsTheCopyOnlyWhenAsked()
        Dim strFolder As String = NewFolder()
        Dim strSource As String = Path.Combine(strFolder, "source.bin")
        Dim strDestination As String = Path.Combine(strFolder, "copy.bin")
        File.WriteAllBytes(strSource, New Byte(4095) {})
        Using objMain As frmMain = ShowMain()
            objMain.tabBench.SelectedTab = objMain.tabCopyFile
            objMain.txtSource.Text = strSource
            objMain.txtDestionation.Text = strDestination
            objMain.chkKill.Checked = True
            objMain.cmdCopyFileBench.PerformClick()
            Assert.False(File.Exists(strDestination))

            objMain.chkKill.Checked = False
            objMain.cmdCopyFileBench.PerformClick()
            Assert.Equal(4096, New FileInfo(strDestination).Length)
            Assert.Contains("Copy " & strSource & " to " & strDestination, objMain.txtOutput.Text)
            Assert.Contains("  Size: 4096", objMain.txtOutput.Text)
            Assert.Contains(" ms", objMain.txtOutput.Text)
            Assert.Contains("  Transfer Rate: ", objMain.txtOutput.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CreateFileTabWritesOneFileOrTwoAtOnce()
        Dim strFolder As String = NewFolder()
        Dim strFile1 As String = Path.Combine(strFolder, "one.bin")
        Dim strFile2 As String = Path.Combine(strFolder, "two.bin")
        Using objMain As frmMain = ShowMain()
            objMain.tabBench.SelectedTab = objMain.tabCreateFile
            objMain.txtNewFileName.Text = strFile1
            objMain.chkRemove.Checked = False
            objMain.txtBlockSize.Text = "4"
            objMain.cboSizeMagnitude.SelectedIndex = 0
            objMain.numBlocks.Value = 3
            Assert.Equal("(File size will be 12 KB; 4 KB * 3 blocks)", objMain.lblFileSize.Text)
            objMain.cmdCreateBench.PerformClick()
            Assert.Contains("Created file: " & strFile1, objMain.txtOutput.Text)
            Assert.Contains("  Size: 12288 bytes", objMain.txtOutput.Text)
            Assert.True(File.Exists(strFile1))

            objMain.txtOutput.Text = ""
            objMain.chkTwoThreads.Checked = True
            objMain.txtNewFileName2.Text = strFile2
            objMain.cmdCreateBench.PerformClick()
            Assert.Contains("Created file: " & strFile1, objMain.txtOutput.Text)
            Assert.Contains("Created file: " & strFile2, objMain.txtOutput.Text)
            Assert.True(File.Exists(strFile2))
        End Using
    End Sub

    <Fact>
    Public Sub ReadFileTabReadsOneFileOrTwoOnTwoThreads()
        Dim strFolder As String = NewFolder()
        Dim strFile1 As String = Path.Combine(strFolder, "one.bin")
        Dim strFile2 As String = Path.Combine(strFolder, "two.bin")
        File.WriteAllBytes(strFile1, New Byte(8191) {})
        File.WriteAllBytes(strFile2, New Byte(2047) {})
        Using objMain As frmMain = ShowMain()
            objMain.tabBench.SelectedTab = objMain.tabReadFile
            objMain.txtReadSourceFile.Text = strFile1
            objMain.txtReadBlockSize.Text = "1"
            objMain.cmdReadBench.PerformClick()
            Assert.Contains("Read file: " & strFile1, objMain.txtOutput.Text)
            Assert.Contains("  Size: 8192 bytes", objMain.txtOutput.Text)

            objMain.chkTwoReadThreads.Checked = True
            objMain.txtReadSourceFile2.Text = strFile2
            objMain.cmdReadBench.PerformClick()
            Assert.Contains("Read file: " & strFile2, objMain.txtOutput.Text)
            Assert.Contains("  Size: 2048 bytes", objMain.txtOutput.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CreateFileBatchTabGrowsTheFileEachPass()
        Dim strFile As String = Path.Combine(NewFolder(), "batch.bin")
        Using objMain As frmMain = ShowMain()
            objMain.tabBench.SelectedTab = objMain.tabBatch
            objMain.txtBatchFileName.Text = strFile
            objMain.txtBatchBlockSize.Text = "1"
            objMain.cboBatchSizeMagnitude.SelectedIndex = 0
            objMain.numBatchInitialBlocks.Value = 2
            objMain.numBatchIncrease.Value = 1
            objMain.numBatchIncrements.Value = 3
            Assert.Equal("(Initial file size will be 2 KB)", objMain.lblBatchInitialSize.Text)
            Assert.Equal("(Last file size will be 4 KB)", objMain.lblBatchLastFileSize.Text)
            objMain.cmdBatchBench.PerformClick()
            Assert.Contains("2 KB; " & strFile & "; 2048 bytes; ", objMain.txtOutput.Text)
            Assert.Contains("3 KB; " & strFile & "; 3072 bytes; ", objMain.txtOutput.Text)
            Assert.Contains("4 KB; " & strFile & "; 4096 bytes; ", objMain.txtOutput.Text)
            Assert.DoesNotContain("5 KB; ", objMain.txtOutput.Text)
            Assert.False(File.Exists(strFile))
        End Using
    End Sub

End Class

''' <summary>
''' The size rules that the Create File tabs rest on, read through their labels.
''' </summary>
Public Class SizeRuleTests

    <Fact>
    Public Sub BlockSizeThatIsNoNumberKeepsTheLabelAndCreatesAnEmptyFile()
        Dim strFile As String = Path.Combine(NewFolder(), "empty.bin")
        Using objMain As frmMain = ShowMain()
            objMain.tabBench.SelectedTab = objMain.tabCreateFile
            objMain.txtNewFileName.Text = strFile
            objMain.chkRemove.Checked = False
            objMain.txtBlockSize.Text = "two"
            Assert.Equal("(File size will be 48 MB; 2 MB * 24 blocks)", objMain.lblFileSize.Text)
            objMain.cmdCreateBench.PerformClick()
            Assert.Contains("  Size: 0 bytes", objMain.txtOutput.Text)
            Assert.Equal(0, New FileInfo(strFile).Length)
        End Using
    End Sub

    <Fact>
    Public Sub BatchLabelsShowTheFirstAndTheLastPass()
        Using objMain As frmMain = ShowMain()
            Assert.Equal("(Initial file size will be 48 MB)", objMain.lblBatchInitialSize.Text)
            Assert.Equal("(Last file size will be 84 MB)", objMain.lblBatchLastFileSize.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SizeTextSwitchesUnitAtOneMegabyteAndOneGigabyte()
        Using objMain As frmMain = ShowMain()
            objMain.numBlocks.Value = 1
            objMain.cboSizeMagnitude.SelectedIndex = 0
            objMain.txtBlockSize.Text = "1023"
            Assert.StartsWith("(File size will be 1023 KB;", objMain.lblFileSize.Text)
            objMain.txtBlockSize.Text = "1024"
            Assert.StartsWith("(File size will be 1 MB;", objMain.lblFileSize.Text)
            objMain.cboSizeMagnitude.SelectedIndex = 1
            Assert.StartsWith("(File size will be 1 GB;", objMain.lblFileSize.Text)
        End Using
    End Sub

End Class
End Namespace
