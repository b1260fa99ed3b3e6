Namespace DiskBench
''' <summary>
''' Asks the version server (appSettings key VersionCheckUrl) for the newest version and compares
''' it with this program's. The monthly choice and the date of the last check are saved settings.
''' </summary>
Friend Class VersionCheck

#Region "Private Members"

    Private Const cSection As String = "VersionCheck"
    Private m_strProduct As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name

#End Region

#Region "Public Methods"

    '/// <summary>The saved monthly choice, or p_blnDefault when none is saved.</summary>
    Public Function GetMonthlyVersionCheck(ByVal p_blnDefault As Boolean) As Boolean
        Return CBool(GetSetting(m_strProduct, cSection, "Monthly", CStr(p_blnDefault)))
    End Function

    Public Sub SetMonthlyVersionCheck(ByVal p_blnMonthly As Boolean)
        SaveSetting(m_strProduct, cSection, "Monthly", CStr(p_blnMonthly))
    End Sub

    '/// <summary>Tells the user of a newer version; with p_blnTellAlways also that this is the
    '/// newest, or that the check failed.</summary>
    Public Sub CheckNewVersion(ByVal p_blnTellAlways As Boolean)
        Dim objThisVersion As Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        Dim objNewVersion As Version
        Try
            Using objClient As New System.Net.WebClient()
                objNewVersion = New Version(Trim(objClient.DownloadString(System.Configuration.ConfigurationManager.AppSettings("VersionCheckUrl"))))
            End Using
        Catch
            If p_blnTellAlways Then
                MsgBox("The check for a new version failed: " & Err.Description, MsgBoxStyle.Exclamation)
            End If
            Exit Sub
        End Try

        SaveSetting(m_strProduct, cSection, "LastCheck", Format(Now, "yyyy-MM-dd"))
        If objNewVersion > objThisVersion Then
            MsgBox("A newer version of " & m_strProduct & " exists: " & objNewVersion.ToString & " (this is " & objThisVersion.ToString & ").", MsgBoxStyle.Information)
        ElseIf p_blnTellAlways Then
            MsgBox("This is the newest version of " & m_strProduct & " (" & objThisVersion.ToString & ").", MsgBoxStyle.Information)
        End If
    End Sub

    '/// <summary>Checks when the monthly check is on and the last check is a month old or
    '/// there has been none.</summary>
    Public Sub ScheduleCheckNewVersion()
        If Not GetMonthlyVersionCheck(False) Then
            Exit Sub
        End If
        Dim strLastCheck As String = GetSetting(m_strProduct, cSection, "LastCheck", "")
        If strLastCheck = "" OrElse DateAdd(DateInterval.Month, 1, CDate(strLastCheck)) <= Now Then
            CheckNewVersion(False)
        End If
    End Sub

#End Region

End Class
End Namespace
