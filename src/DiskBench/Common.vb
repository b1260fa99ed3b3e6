' Starts the program by showing the splash form in the public SP field, letting pending messages
' paint it, then calling ShowMain on a new Application.
Namespace DiskBench
Module Common

#Region " Public Members "

    ' Splash Form
    Public SP As frmSplash

#End Region

#Region " Public Methods "

    <STAThread()> _
    Public Sub Main()

        ' Put up splash screen
        SP = New frmSplash
        SP.Show()
        System.Windows.Forms.Application.DoEvents()

        Dim objApplication As New Application
        objApplication.ShowMain()

    End Sub

#End Region

End Module
End Namespace
