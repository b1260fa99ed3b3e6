Namespace DiskBench
''' <summary>
''' Helpers for the program's windows.
''' </summary>
Friend Class SysUtilities

    '/// <summary>Puts the form in the middle of the working area of its screen.</summary>
    Public Sub CenterForm(ByVal p_frmForm As Form)
        Dim rctArea As Rectangle = Screen.FromControl(p_frmForm).WorkingArea
        p_frmForm.Location = New Point(rctArea.Left + (rctArea.Width - p_frmForm.Width) \ 2, _
                                       rctArea.Top + (rctArea.Height - p_frmForm.Height) \ 2)
    End Sub

End Class
End Namespace
