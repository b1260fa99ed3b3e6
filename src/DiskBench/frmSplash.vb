' Splash form that shows the assembly name, version and company, with AddText lines appended
' during startup. AddText pumps messages so the text appears while startup work holds the UI
' thread. On close, the form keeps pumping messages until about two seconds have passed since the
' last text change.
Namespace DiskBench
Friend Class frmSplash
  Inherits System.Windows.Forms.Form
  Private StartTime As Date


  Private Sub frmSplash_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    StartTime = Now
    lblProductName.Text = System.Reflection.Assembly.GetExecutingAssembly.GetName().Name
    Me.AddText(Application.ProductName & " V" & Application.ProductVersion)
    Me.AddText(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).CompanyName)
  End Sub
  Public Sub AddText(strText As String)
    Try
      txtText.Text = txtText.Text & strText & Chr(13) & Chr(10)
      ' Each new line restarts the two-second minimum display time.
      StartTime = Now
      System.Windows.Forms.Application.DoEvents()
    Catch
      MsgBox(Me.GetType.FullName & ".AddText: " & Err.Number.ToString & ": " & Err.Description)
    End Try
  End Sub


  Private Sub frmSplash_Closed(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Closed
    ' DateDiff counts whole-second boundaries crossed, so the actual wait can be a little under
    ' two seconds.
    Do While DateDiff(DateInterval.Second, StartTime, Now) < 2
      System.Windows.Forms.Application.DoEvents()
    Loop
  End Sub
End Class
End Namespace
