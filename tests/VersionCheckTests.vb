Imports System.Net

Namespace DiskBench
''' <summary>
''' VersionCheck against a version server on 127.0.0.1 (the port in this project's App.config).
''' </summary>
Public Class VersionCheckTests

    ''' <summary>Answers every GET with one version line and counts the requests.</summary>
    Private Class VersionServer
        Implements IDisposable
        Private m_objListener As New HttpListener()
        Public Requests As Integer

        Public Sub New(ByVal p_strVersion As String)
            m_objListener.Prefixes.Add("http://127.0.0.1:18731/")
            m_objListener.Start()
            m_objListener.BeginGetContext(AddressOf Answer, p_strVersion)
        End Sub

        Private Sub Answer(ByVal p_objResult As IAsyncResult)
            Try
                Dim objContext As HttpListenerContext = m_objListener.EndGetContext(p_objResult)
                Requests += 1
                Dim bytAnswer() As Byte = Text.Encoding.ASCII.GetBytes(CStr(p_objResult.AsyncState) & vbLf)
                objContext.Response.OutputStream.Write(bytAnswer, 0, bytAnswer.Length)
                objContext.Response.Close()
                m_objListener.BeginGetContext(AddressOf Answer, p_objResult.AsyncState)
            Catch
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_objListener.Close()
        End Sub
    End Class

    Private ReadOnly m_strThisVersion As String = GetType(VersionCheck).Assembly.GetName().Version.ToString()

    Private Function LastCheck() As String
        Return GetSetting("DiskBench", "VersionCheck", "LastCheck", "")
    End Function

    <Fact>
    Public Sub CheckSavesItsDateOnlyWhenTheServerAnswers()
        SaveSetting("DiskBench", "VersionCheck", "LastCheck", "")
        Call New VersionCheck().CheckNewVersion(False)
        Assert.Equal("", LastCheck())

        Using objServer As New VersionServer(m_strThisVersion)
            Call New VersionCheck().CheckNewVersion(False)
            Assert.Equal(1, objServer.Requests)
        End Using
        Assert.Equal(Format(Now, "yyyy-MM-dd"), LastCheck())
    End Sub

    <Fact>
    Public Sub MonthlyChoiceLastsAndBeatsTheDefault()
        Call New VersionCheck().SetMonthlyVersionCheck(True)
        Assert.True(New VersionCheck().GetMonthlyVersionCheck(False))
        Call New VersionCheck().SetMonthlyVersionCheck(False)
        Assert.False(New VersionCheck().GetMonthlyVersionCheck(True))
    End Sub

    <Fact>
    Public Sub ScheduleChecksOnlyWhenTheLastCheckIsAMonthOld()
        Using objServer As New VersionServer(m_strThisVersion)
            Try
                Call New VersionCheck().SetMonthlyVersionCheck(True)
                SaveSetting("DiskBench", "VersionCheck", "LastCheck", Format(DateAdd(DateInterval.Day, -32, Now), "yyyy-MM-dd"))
                Call New VersionCheck().ScheduleCheckNewVersion()
                Assert.Equal(1, objServer.Requests)
                Assert.Equal(Format(Now, "yyyy-MM-dd"), LastCheck())

                SaveSetting("DiskBench", "VersionCheck", "LastCheck", Format(DateAdd(DateInterval.Day, -20, Now), "yyyy-MM-dd"))
                Call New VersionCheck().ScheduleCheckNewVersion()
                Assert.Equal(1, objServer.Requests)
            Finally
                Call New VersionCheck().SetMonthlyVersionCheck(False)
            End Try
        End Using
    End Sub

End Class
End Namespace
