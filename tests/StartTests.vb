Namespace DiskBench
Public Class StartTests

    <Fact>
    Public Sub MainWindowLoadsWithItsSizeDefaults()
        Using objMain As frmMain = ShowMain()
            Assert.Equal(New Object() {"KB", "MB", "GB"}, objMain.cboSizeMagnitude.Items.Cast(Of Object)().ToArray())
            Assert.Equal("MB", objMain.cboSizeMagnitude.Text)
            Assert.Equal("(File size will be 48 MB; 2 MB * 24 blocks)", objMain.lblFileSize.Text)
        End Using
    End Sub

End Class
End Namespace
