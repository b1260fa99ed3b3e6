Namespace DiskBench
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplash
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
    If Disposing Then
      If Not components Is Nothing Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(Disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer
  Public ToolTip1 As System.Windows.Forms.ToolTip
  Public WithEvents imgLogo As System.Windows.Forms.PictureBox
  Public WithEvents lblProductName As System.Windows.Forms.Label
  Friend WithEvents txtText As System.Windows.Forms.TextBox
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSplash))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.imgLogo = New System.Windows.Forms.PictureBox
    Me.lblProductName = New System.Windows.Forms.Label
    Me.txtText = New System.Windows.Forms.TextBox
    Me.SuspendLayout()
    '
    'imgLogo
    '
    Me.imgLogo.Cursor = System.Windows.Forms.Cursors.Default
    Me.imgLogo.Image = CType(resources.GetObject("imgLogo.Image"), System.Drawing.Image)
    Me.imgLogo.Location = New System.Drawing.Point(16, 16)
    Me.imgLogo.Name = "imgLogo"
    Me.imgLogo.Size = New System.Drawing.Size(32, 32)
    Me.imgLogo.TabIndex = 0
    Me.imgLogo.TabStop = False
    '
    'lblProductName
    '
    Me.lblProductName.AutoSize = True
    Me.lblProductName.BackColor = System.Drawing.SystemColors.Control
    Me.lblProductName.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblProductName.Font = New System.Drawing.Font("Arial", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblProductName.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblProductName.Location = New System.Drawing.Point(121, 16)
    Me.lblProductName.Name = "lblProductName"
    Me.lblProductName.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblProductName.Size = New System.Drawing.Size(102, 35)
    Me.lblProductName.TabIndex = 0
    Me.lblProductName.Text = "MyApp"
    Me.lblProductName.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'txtText
    '
    Me.txtText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtText.Location = New System.Drawing.Point(8, 72)
    Me.txtText.Multiline = True
    Me.txtText.Name = "txtText"
    Me.txtText.Size = New System.Drawing.Size(344, 232)
    Me.txtText.TabIndex = 0
    Me.txtText.Text = ""
    '
    'frmSplash
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(362, 288)
    Me.ControlBox = False
    Me.Controls.Add(Me.txtText)
    Me.Controls.Add(Me.imgLogo)
    Me.Controls.Add(Me.lblProductName)
    Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.KeyPreview = True
    Me.Location = New System.Drawing.Point(17, 94)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(370, 296)
    Me.Name = "frmSplash"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.ResumeLayout(False)

  End Sub
End Class
End Namespace
