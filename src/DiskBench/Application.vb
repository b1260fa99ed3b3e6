Namespace DiskBench
''' <summary>
''' The program's start: holds the command line, runs the main window and shows the About box.
''' Inside Namespace DiskBench the name Application means this class, so it hands on the product
''' name and version of the Windows Forms Application.
''' </summary>
Friend Class Application

#Region " Public Members "

    ' Command line arguments
    Friend AH As ArgumentHandler

#End Region

#Region " Public Properties "

    Public Shared ReadOnly Property ProductName() As String
        Get
            Return System.Windows.Forms.Application.ProductName
        End Get
    End Property

    Public Shared ReadOnly Property ProductVersion() As String
        Get
            Return System.Windows.Forms.Application.ProductVersion
        End Get
    End Property

#End Region

#Region " Public Methods "

    Public Sub New()
        '-- The words after the program's name
        Dim strWords() As String = Environment.GetCommandLineArgs()
        AH = New ArgumentHandler(strWords.Skip(1).ToArray())
    End Sub

    ' Creates the main window, closes the splash screen and runs until the main window closes
    Public Sub ShowMain()
        Dim objMain As frmMain = New frmMain(Me)
        SP.Close()
        System.Windows.Forms.Application.Run(objMain)
    End Sub

    Public Sub ShowAboutBox()
        MsgBox(ProductName & " V" & ProductVersion & ControlChars.CrLf & System.Windows.Forms.Application.CompanyName, MsgBoxStyle.Information, "About " & ProductName)
    End Sub

#End Region

End Class
End Namespace
