Namespace DiskBench

Partial Class frmMain
    Inherits System.Windows.Forms.Form

    #Region " Windows Forms Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Info As System.Windows.Forms.StatusBarPanel
    Public WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsCheckForUpdatesNow As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsCheckForUpdatesEveryMonth As System.Windows.Forms.MenuItem
    Friend WithEvents tabBench As System.Windows.Forms.TabControl
    Public WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Public WithEvents mnuFile As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents tabCopyFile As System.Windows.Forms.TabPage
    Friend WithEvents sbInfo As System.Windows.Forms.StatusBar
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents chkTwoReadThreads As System.Windows.Forms.CheckBox
    Friend WithEvents cmdRead2 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblReadSource2 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtSource As System.Windows.Forms.TextBox
    Friend WithEvents txtReadSourceFile2 As System.Windows.Forms.TextBox
    Friend WithEvents txtDestionation As System.Windows.Forms.TextBox
    Friend WithEvents numBatchInitialBlocks As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdSource As System.Windows.Forms.Button
    Friend WithEvents tabReadFile As System.Windows.Forms.TabPage
    Friend WithEvents lblDestionation As System.Windows.Forms.Label
    Friend WithEvents cmdDestionation As System.Windows.Forms.Button
    Friend WithEvents chkKill As System.Windows.Forms.CheckBox
    Friend WithEvents txtOutput As System.Windows.Forms.TextBox
    Friend WithEvents cmdCopyFileBench As System.Windows.Forms.Button
    Friend WithEvents tabCreateFile As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboSizeMagnitude As System.Windows.Forms.ComboBox
    Friend WithEvents lblMB As System.Windows.Forms.Label
    Friend WithEvents chkRemove As System.Windows.Forms.CheckBox
    Friend WithEvents numBatchIncrements As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmdCreateBench As System.Windows.Forms.Button
    Friend WithEvents cmdNewFile As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtNewFileName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents numBlocks As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtBlockSize As System.Windows.Forms.TextBox
    Friend WithEvents lblFileSize As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdNewFile2 As System.Windows.Forms.Button
    Friend WithEvents lblReadBlockSize As System.Windows.Forms.Label
    Friend WithEvents txtNewFileName2 As System.Windows.Forms.TextBox
    Friend WithEvents lblBatchLastFileSize As System.Windows.Forms.Label
    Friend WithEvents chkTwoThreads As System.Windows.Forms.CheckBox
    Friend WithEvents tabBatch As System.Windows.Forms.TabPage
    Friend WithEvents cmdBatchSelectFile As System.Windows.Forms.Button
    Friend WithEvents lblBatchInitialSize As System.Windows.Forms.Label
    Friend WithEvents txtBatchFileName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdBatchBench As System.Windows.Forms.Button
    Friend WithEvents cboBatchSizeMagnitude As System.Windows.Forms.ComboBox
    Friend WithEvents txtBatchBlockSize As System.Windows.Forms.TextBox
    Friend WithEvents cmdReadBench As System.Windows.Forms.Button
    Friend WithEvents txtReadBlockSize As System.Windows.Forms.TextBox
    Friend WithEvents cmdRead As System.Windows.Forms.Button
    Friend WithEvents txtReadSourceFile As System.Windows.Forms.TextBox
    Friend WithEvents numBatchIncrease As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblReadSource As System.Windows.Forms.Label
    Public ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtBlockSize = New System.Windows.Forms.TextBox
        Me.txtReadBlockSize = New System.Windows.Forms.TextBox
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuToolsCheckForUpdatesNow = New System.Windows.Forms.MenuItem
        Me.mnuToolsCheckForUpdatesEveryMonth = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem
        Me.sbInfo = New System.Windows.Forms.StatusBar
        Me.Info = New System.Windows.Forms.StatusBarPanel
        Me.tabBench = New System.Windows.Forms.TabControl
        Me.tabCopyFile = New System.Windows.Forms.TabPage
        Me.chkKill = New System.Windows.Forms.CheckBox
        Me.cmdCopyFileBench = New System.Windows.Forms.Button
        Me.cmdDestionation = New System.Windows.Forms.Button
        Me.txtDestionation = New System.Windows.Forms.TextBox
        Me.lblDestionation = New System.Windows.Forms.Label
        Me.cmdSource = New System.Windows.Forms.Button
        Me.txtSource = New System.Windows.Forms.TextBox
        Me.lblSource = New System.Windows.Forms.Label
        Me.tabCreateFile = New System.Windows.Forms.TabPage
        Me.numBlocks = New System.Windows.Forms.NumericUpDown
        Me.cmdNewFile2 = New System.Windows.Forms.Button
        Me.txtNewFileName2 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblFileSize = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboSizeMagnitude = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkRemove = New System.Windows.Forms.CheckBox
        Me.cmdCreateBench = New System.Windows.Forms.Button
        Me.cmdNewFile = New System.Windows.Forms.Button
        Me.txtNewFileName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkTwoThreads = New System.Windows.Forms.CheckBox
        Me.tabReadFile = New System.Windows.Forms.TabPage
        Me.cmdRead2 = New System.Windows.Forms.Button
        Me.txtReadSourceFile2 = New System.Windows.Forms.TextBox
        Me.lblReadSource2 = New System.Windows.Forms.Label
        Me.chkTwoReadThreads = New System.Windows.Forms.CheckBox
        Me.lblMB = New System.Windows.Forms.Label
        Me.lblReadBlockSize = New System.Windows.Forms.Label
        Me.cmdReadBench = New System.Windows.Forms.Button
        Me.cmdRead = New System.Windows.Forms.Button
        Me.txtReadSourceFile = New System.Windows.Forms.TextBox
        Me.lblReadSource = New System.Windows.Forms.Label
        Me.tabBatch = New System.Windows.Forms.TabPage
        Me.numBatchIncrements = New System.Windows.Forms.NumericUpDown
        Me.numBatchIncrease = New System.Windows.Forms.NumericUpDown
        Me.numBatchInitialBlocks = New System.Windows.Forms.NumericUpDown
        Me.lblBatchLastFileSize = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblBatchInitialSize = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.cboBatchSizeMagnitude = New System.Windows.Forms.ComboBox
        Me.txtBatchBlockSize = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdBatchBench = New System.Windows.Forms.Button
        Me.cmdBatchSelectFile = New System.Windows.Forms.Button
        Me.txtBatchFileName = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtOutput = New System.Windows.Forms.TextBox
        CType(Me.Info, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabBench.SuspendLayout()
        Me.tabCopyFile.SuspendLayout()
        Me.tabCreateFile.SuspendLayout()
        CType(Me.numBlocks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabReadFile.SuspendLayout()
        Me.tabBatch.SuspendLayout()
        CType(Me.numBatchIncrements, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBatchIncrease, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBatchInitialBlocks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtBlockSize
        '
        Me.txtBlockSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBlockSize.Location = New System.Drawing.Point(112, 72)
        Me.txtBlockSize.Name = "txtBlockSize"
        Me.txtBlockSize.Size = New System.Drawing.Size(48, 20)
        Me.txtBlockSize.TabIndex = 8
        Me.txtBlockSize.Text = "2"
        Me.ToolTip1.SetToolTip(Me.txtBlockSize, "Please remember that this has nothing to do with ""disk-blocks"", but the extra amo" & _
                "unt of RAM used when running the program.")
        '
        'txtReadBlockSize
        '
        Me.txtReadBlockSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReadBlockSize.Location = New System.Drawing.Point(112, 72)
        Me.txtReadBlockSize.Name = "txtReadBlockSize"
        Me.txtReadBlockSize.Size = New System.Drawing.Size(48, 20)
        Me.txtReadBlockSize.TabIndex = 8
        Me.txtReadBlockSize.Text = "32"
        Me.ToolTip1.SetToolTip(Me.txtReadBlockSize, "Don't use more than 80% of your available physical memory.")
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuTools, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 0
        Me.mnuFileExit.Text = "&Exit"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 1
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuToolsCheckForUpdatesNow, Me.mnuToolsCheckForUpdatesEveryMonth})
        Me.mnuTools.Text = "&Tools"
        '
        'mnuToolsCheckForUpdatesNow
        '
        Me.mnuToolsCheckForUpdatesNow.Index = 0
        Me.mnuToolsCheckForUpdatesNow.Text = "&Check for updates now"
        '
        'mnuToolsCheckForUpdatesEveryMonth
        '
        Me.mnuToolsCheckForUpdatesEveryMonth.Index = 1
        Me.mnuToolsCheckForUpdatesEveryMonth.Text = "Check for updates every &month"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 2
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 0
        Me.mnuHelpAbout.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.mnuHelpAbout.Text = "&About..."
        '
        'sbInfo
        '
        Me.sbInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.sbInfo.Dock = System.Windows.Forms.DockStyle.None
        Me.sbInfo.Location = New System.Drawing.Point(0, 416)
        Me.sbInfo.Name = "sbInfo"
        Me.sbInfo.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.Info})
        Me.sbInfo.ShowPanels = True
        Me.sbInfo.Size = New System.Drawing.Size(472, 26)
        Me.sbInfo.TabIndex = 0
        '
        'Info
        '
        Me.Info.Width = 2000
        '
        'tabBench
        '
        Me.tabBench.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabBench.Controls.Add(Me.tabCopyFile)
        Me.tabBench.Controls.Add(Me.tabCreateFile)
        Me.tabBench.Controls.Add(Me.tabReadFile)
        Me.tabBench.Controls.Add(Me.tabBatch)
        Me.tabBench.Location = New System.Drawing.Point(8, 8)
        Me.tabBench.Name = "tabBench"
        Me.tabBench.SelectedIndex = 0
        Me.tabBench.Size = New System.Drawing.Size(456, 184)
        Me.tabBench.TabIndex = 1
        '
        'tabCopyFile
        '
        Me.tabCopyFile.Controls.Add(Me.chkKill)
        Me.tabCopyFile.Controls.Add(Me.cmdCopyFileBench)
        Me.tabCopyFile.Controls.Add(Me.cmdDestionation)
        Me.tabCopyFile.Controls.Add(Me.txtDestionation)
        Me.tabCopyFile.Controls.Add(Me.lblDestionation)
        Me.tabCopyFile.Controls.Add(Me.cmdSource)
        Me.tabCopyFile.Controls.Add(Me.txtSource)
        Me.tabCopyFile.Controls.Add(Me.lblSource)
        Me.tabCopyFile.Location = New System.Drawing.Point(4, 23)
        Me.tabCopyFile.Name = "tabCopyFile"
        Me.tabCopyFile.Size = New System.Drawing.Size(448, 157)
        Me.tabCopyFile.TabIndex = 0
        Me.tabCopyFile.Text = "Copy File"
        '
        'chkKill
        '
        Me.chkKill.Checked = True
        Me.chkKill.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkKill.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkKill.Location = New System.Drawing.Point(200, 64)
        Me.chkKill.Name = "chkKill"
        Me.chkKill.Size = New System.Drawing.Size(128, 24)
        Me.chkKill.TabIndex = 7
        Me.chkKill.Text = "&Kill Destination File"
        '
        'cmdCopyFileBench
        '
        Me.cmdCopyFileBench.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCopyFileBench.Location = New System.Drawing.Point(112, 64)
        Me.cmdCopyFileBench.Name = "cmdCopyFileBench"
        Me.cmdCopyFileBench.Size = New System.Drawing.Size(80, 23)
        Me.cmdCopyFileBench.TabIndex = 6
        Me.cmdCopyFileBench.Text = "Start &Bench"
        '
        'cmdDestionation
        '
        Me.cmdDestionation.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDestionation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDestionation.Location = New System.Drawing.Point(416, 32)
        Me.cmdDestionation.Name = "cmdDestionation"
        Me.cmdDestionation.Size = New System.Drawing.Size(24, 23)
        Me.cmdDestionation.TabIndex = 5
        Me.cmdDestionation.Text = "..."
        '
        'txtDestionation
        '
        Me.txtDestionation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDestionation.Location = New System.Drawing.Point(112, 32)
        Me.txtDestionation.Name = "txtDestionation"
        Me.txtDestionation.Size = New System.Drawing.Size(296, 20)
        Me.txtDestionation.TabIndex = 4
        Me.txtDestionation.Text = ""
        '
        'lblDestionation
        '
        Me.lblDestionation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDestionation.Location = New System.Drawing.Point(8, 35)
        Me.lblDestionation.Name = "lblDestionation"
        Me.lblDestionation.Size = New System.Drawing.Size(104, 16)
        Me.lblDestionation.TabIndex = 3
        Me.lblDestionation.Text = "&Destination File"
        '
        'cmdSource
        '
        Me.cmdSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSource.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSource.Location = New System.Drawing.Point(416, 8)
        Me.cmdSource.Name = "cmdSource"
        Me.cmdSource.Size = New System.Drawing.Size(24, 23)
        Me.cmdSource.TabIndex = 2
        Me.cmdSource.Text = "..."
        '
        'txtSource
        '
        Me.txtSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSource.Location = New System.Drawing.Point(112, 8)
        Me.txtSource.Name = "txtSource"
        Me.txtSource.Size = New System.Drawing.Size(296, 20)
        Me.txtSource.TabIndex = 1
        Me.txtSource.Text = ""
        '
        'lblSource
        '
        Me.lblSource.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSource.Location = New System.Drawing.Point(8, 11)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(96, 16)
        Me.lblSource.TabIndex = 0
        Me.lblSource.Text = "&Source File"
        '
        'tabCreateFile
        '
        Me.tabCreateFile.Controls.Add(Me.numBlocks)
        Me.tabCreateFile.Controls.Add(Me.cmdNewFile2)
        Me.tabCreateFile.Controls.Add(Me.txtNewFileName2)
        Me.tabCreateFile.Controls.Add(Me.Label3)
        Me.tabCreateFile.Controls.Add(Me.lblFileSize)
        Me.tabCreateFile.Controls.Add(Me.Label4)
        Me.tabCreateFile.Controls.Add(Me.cboSizeMagnitude)
        Me.tabCreateFile.Controls.Add(Me.txtBlockSize)
        Me.tabCreateFile.Controls.Add(Me.Label2)
        Me.tabCreateFile.Controls.Add(Me.chkRemove)
        Me.tabCreateFile.Controls.Add(Me.cmdCreateBench)
        Me.tabCreateFile.Controls.Add(Me.cmdNewFile)
        Me.tabCreateFile.Controls.Add(Me.txtNewFileName)
        Me.tabCreateFile.Controls.Add(Me.Label1)
        Me.tabCreateFile.Controls.Add(Me.chkTwoThreads)
        Me.tabCreateFile.Location = New System.Drawing.Point(4, 23)
        Me.tabCreateFile.Name = "tabCreateFile"
        Me.tabCreateFile.Size = New System.Drawing.Size(448, 157)
        Me.tabCreateFile.TabIndex = 1
        Me.tabCreateFile.Text = "Create File"
        '
        'numBlocks
        '
        Me.numBlocks.Location = New System.Drawing.Point(112, 96)
        Me.numBlocks.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numBlocks.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numBlocks.Name = "numBlocks"
        Me.numBlocks.Size = New System.Drawing.Size(48, 20)
        Me.numBlocks.TabIndex = 11
        Me.numBlocks.Value = New Decimal(New Integer() {24, 0, 0, 0})
        '
        'cmdNewFile2
        '
        Me.cmdNewFile2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewFile2.Enabled = False
        Me.cmdNewFile2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdNewFile2.Location = New System.Drawing.Point(416, 48)
        Me.cmdNewFile2.Name = "cmdNewFile2"
        Me.cmdNewFile2.Size = New System.Drawing.Size(24, 23)
        Me.cmdNewFile2.TabIndex = 6
        Me.cmdNewFile2.Text = "..."
        '
        'txtNewFileName2
        '
        Me.txtNewFileName2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNewFileName2.Enabled = False
        Me.txtNewFileName2.Location = New System.Drawing.Point(112, 48)
        Me.txtNewFileName2.Name = "txtNewFileName2"
        Me.txtNewFileName2.Size = New System.Drawing.Size(296, 20)
        Me.txtNewFileName2.TabIndex = 5
        Me.txtNewFileName2.Text = ""
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(8, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "D&estination File"
        '
        'lblFileSize
        '
        Me.lblFileSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFileSize.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblFileSize.Location = New System.Drawing.Point(188, 98)
        Me.lblFileSize.Name = "lblFileSize"
        Me.lblFileSize.Size = New System.Drawing.Size(252, 16)
        Me.lblFileSize.TabIndex = 12
        Me.lblFileSize.Text = "(File size will be 48 MB;  2 MB * 24 blocks)"
        '
        'Label4
        '
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(8, 98)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "&Number of blocks"
        '
        'cboSizeMagnitude
        '
        Me.cboSizeMagnitude.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboSizeMagnitude.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSizeMagnitude.Location = New System.Drawing.Point(168, 72)
        Me.cboSizeMagnitude.Name = "cboSizeMagnitude"
        Me.cboSizeMagnitude.Size = New System.Drawing.Size(52, 22)
        Me.cboSizeMagnitude.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(8, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Block &Size"
        '
        'chkRemove
        '
        Me.chkRemove.Checked = True
        Me.chkRemove.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRemove.Location = New System.Drawing.Point(200, 128)
        Me.chkRemove.Name = "chkRemove"
        Me.chkRemove.Size = New System.Drawing.Size(128, 24)
        Me.chkRemove.TabIndex = 14
        Me.chkRemove.Text = "&Kill Destination File"
        '
        'cmdCreateBench
        '
        Me.cmdCreateBench.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCreateBench.Location = New System.Drawing.Point(112, 128)
        Me.cmdCreateBench.Name = "cmdCreateBench"
        Me.cmdCreateBench.Size = New System.Drawing.Size(80, 23)
        Me.cmdCreateBench.TabIndex = 13
        Me.cmdCreateBench.Text = "Start &Bench"
        '
        'cmdNewFile
        '
        Me.cmdNewFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdNewFile.Location = New System.Drawing.Point(416, 24)
        Me.cmdNewFile.Name = "cmdNewFile"
        Me.cmdNewFile.Size = New System.Drawing.Size(24, 23)
        Me.cmdNewFile.TabIndex = 3
        Me.cmdNewFile.Text = "..."
        '
        'txtNewFileName
        '
        Me.txtNewFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNewFileName.Location = New System.Drawing.Point(112, 24)
        Me.txtNewFileName.Name = "txtNewFileName"
        Me.txtNewFileName.Size = New System.Drawing.Size(296, 20)
        Me.txtNewFileName.TabIndex = 2
        Me.txtNewFileName.Text = ""
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(8, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "&Destination File"
        '
        'chkTwoThreads
        '
        Me.chkTwoThreads.Location = New System.Drawing.Point(8, 8)
        Me.chkTwoThreads.Name = "chkTwoThreads"
        Me.chkTwoThreads.Size = New System.Drawing.Size(196, 16)
        Me.chkTwoThreads.TabIndex = 0
        Me.chkTwoThreads.Text = "&Create two files (threaded)"
        '
        'tabReadFile
        '
        Me.tabReadFile.Controls.Add(Me.cmdRead2)
        Me.tabReadFile.Controls.Add(Me.txtReadSourceFile2)
        Me.tabReadFile.Controls.Add(Me.lblReadSource2)
        Me.tabReadFile.Controls.Add(Me.chkTwoReadThreads)
        Me.tabReadFile.Controls.Add(Me.lblMB)
        Me.tabReadFile.Controls.Add(Me.txtReadBlockSize)
        Me.tabReadFile.Controls.Add(Me.lblReadBlockSize)
        Me.tabReadFile.Controls.Add(Me.cmdReadBench)
        Me.tabReadFile.Controls.Add(Me.cmdRead)
        Me.tabReadFile.Controls.Add(Me.txtReadSourceFile)
        Me.tabReadFile.Controls.Add(Me.lblReadSource)
        Me.tabReadFile.Location = New System.Drawing.Point(4, 23)
        Me.tabReadFile.Name = "tabReadFile"
        Me.tabReadFile.Size = New System.Drawing.Size(448, 157)
        Me.tabReadFile.TabIndex = 3
        Me.tabReadFile.Text = "Read File"
        '
        'cmdRead2
        '
        Me.cmdRead2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRead2.Enabled = False
        Me.cmdRead2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRead2.Location = New System.Drawing.Point(416, 48)
        Me.cmdRead2.Name = "cmdRead2"
        Me.cmdRead2.Size = New System.Drawing.Size(24, 23)
        Me.cmdRead2.TabIndex = 6
        Me.cmdRead2.Text = "..."
        '
        'txtReadSourceFile2
        '
        Me.txtReadSourceFile2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReadSourceFile2.Enabled = False
        Me.txtReadSourceFile2.Location = New System.Drawing.Point(112, 48)
        Me.txtReadSourceFile2.Name = "txtReadSourceFile2"
        Me.txtReadSourceFile2.Size = New System.Drawing.Size(296, 20)
        Me.txtReadSourceFile2.TabIndex = 5
        Me.txtReadSourceFile2.Text = ""
        '
        'lblReadSource2
        '
        Me.lblReadSource2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblReadSource2.Location = New System.Drawing.Point(8, 48)
        Me.lblReadSource2.Name = "lblReadSource2"
        Me.lblReadSource2.Size = New System.Drawing.Size(96, 16)
        Me.lblReadSource2.TabIndex = 4
        Me.lblReadSource2.Text = "&Source File"
        '
        'chkTwoReadThreads
        '
        Me.chkTwoReadThreads.Location = New System.Drawing.Point(8, 8)
        Me.chkTwoReadThreads.Name = "chkTwoReadThreads"
        Me.chkTwoReadThreads.Size = New System.Drawing.Size(196, 16)
        Me.chkTwoReadThreads.TabIndex = 0
        Me.chkTwoReadThreads.Text = "&Read two files (threaded)"
        '
        'lblMB
        '
        Me.lblMB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMB.Location = New System.Drawing.Point(168, 72)
        Me.lblMB.Name = "lblMB"
        Me.lblMB.Size = New System.Drawing.Size(20, 16)
        Me.lblMB.TabIndex = 9
        Me.lblMB.Text = "MB"
        '
        'lblReadBlockSize
        '
        Me.lblReadBlockSize.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblReadBlockSize.Location = New System.Drawing.Point(8, 72)
        Me.lblReadBlockSize.Name = "lblReadBlockSize"
        Me.lblReadBlockSize.Size = New System.Drawing.Size(104, 16)
        Me.lblReadBlockSize.TabIndex = 7
        Me.lblReadBlockSize.Text = "Read file in blocks of "
        '
        'cmdReadBench
        '
        Me.cmdReadBench.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdReadBench.Location = New System.Drawing.Point(112, 104)
        Me.cmdReadBench.Name = "cmdReadBench"
        Me.cmdReadBench.Size = New System.Drawing.Size(80, 23)
        Me.cmdReadBench.TabIndex = 10
        Me.cmdReadBench.Text = "Start &Bench"
        '
        'cmdRead
        '
        Me.cmdRead.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRead.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRead.Location = New System.Drawing.Point(416, 24)
        Me.cmdRead.Name = "cmdRead"
        Me.cmdRead.Size = New System.Drawing.Size(24, 23)
        Me.cmdRead.TabIndex = 3
        Me.cmdRead.Text = "..."
        '
        'txtReadSourceFile
        '
        Me.txtReadSourceFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReadSourceFile.Location = New System.Drawing.Point(112, 24)
        Me.txtReadSourceFile.Name = "txtReadSourceFile"
        Me.txtReadSourceFile.Size = New System.Drawing.Size(296, 20)
        Me.txtReadSourceFile.TabIndex = 2
        Me.txtReadSourceFile.Text = ""
        '
        'lblReadSource
        '
        Me.lblReadSource.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblReadSource.Location = New System.Drawing.Point(8, 24)
        Me.lblReadSource.Name = "lblReadSource"
        Me.lblReadSource.Size = New System.Drawing.Size(96, 16)
        Me.lblReadSource.TabIndex = 1
        Me.lblReadSource.Text = "&Source File"
        '
        'tabBatch
        '
        Me.tabBatch.Controls.Add(Me.numBatchIncrements)
        Me.tabBatch.Controls.Add(Me.numBatchIncrease)
        Me.tabBatch.Controls.Add(Me.numBatchInitialBlocks)
        Me.tabBatch.Controls.Add(Me.lblBatchLastFileSize)
        Me.tabBatch.Controls.Add(Me.Label9)
        Me.tabBatch.Controls.Add(Me.Label7)
        Me.tabBatch.Controls.Add(Me.lblBatchInitialSize)
        Me.tabBatch.Controls.Add(Me.Label8)
        Me.tabBatch.Controls.Add(Me.cboBatchSizeMagnitude)
        Me.tabBatch.Controls.Add(Me.txtBatchBlockSize)
        Me.tabBatch.Controls.Add(Me.Label6)
        Me.tabBatch.Controls.Add(Me.cmdBatchBench)
        Me.tabBatch.Controls.Add(Me.cmdBatchSelectFile)
        Me.tabBatch.Controls.Add(Me.txtBatchFileName)
        Me.tabBatch.Controls.Add(Me.Label5)
        Me.tabBatch.Location = New System.Drawing.Point(4, 23)
        Me.tabBatch.Name = "tabBatch"
        Me.tabBatch.Size = New System.Drawing.Size(448, 157)
        Me.tabBatch.TabIndex = 2
        Me.tabBatch.Text = "Create File Batch"
        '
        'numBatchIncrements
        '
        Me.numBatchIncrements.Location = New System.Drawing.Point(128, 104)
        Me.numBatchIncrements.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numBatchIncrements.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numBatchIncrements.Name = "numBatchIncrements"
        Me.numBatchIncrements.Size = New System.Drawing.Size(48, 20)
        Me.numBatchIncrements.TabIndex = 12
        Me.numBatchIncrements.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'numBatchIncrease
        '
        Me.numBatchIncrease.Location = New System.Drawing.Point(128, 80)
        Me.numBatchIncrease.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numBatchIncrease.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numBatchIncrease.Name = "numBatchIncrease"
        Me.numBatchIncrease.Size = New System.Drawing.Size(48, 20)
        Me.numBatchIncrease.TabIndex = 10
        Me.numBatchIncrease.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'numBatchInitialBlocks
        '
        Me.numBatchInitialBlocks.Location = New System.Drawing.Point(128, 56)
        Me.numBatchInitialBlocks.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numBatchInitialBlocks.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numBatchInitialBlocks.Name = "numBatchInitialBlocks"
        Me.numBatchInitialBlocks.Size = New System.Drawing.Size(48, 20)
        Me.numBatchInitialBlocks.TabIndex = 7
        Me.numBatchInitialBlocks.Value = New Decimal(New Integer() {24, 0, 0, 0})
        '
        'lblBatchLastFileSize
        '
        Me.lblBatchLastFileSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBatchLastFileSize.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblBatchLastFileSize.Location = New System.Drawing.Point(192, 106)
        Me.lblBatchLastFileSize.Name = "lblBatchLastFileSize"
        Me.lblBatchLastFileSize.Size = New System.Drawing.Size(252, 16)
        Me.lblBatchLastFileSize.TabIndex = 13
        Me.lblBatchLastFileSize.Text = "(Last file size will be 0 MB)"
        '
        'Label9
        '
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Location = New System.Drawing.Point(8, 106)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(112, 16)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "&Number of file creates"
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(8, 82)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 16)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "&Block increase"
        '
        'lblBatchInitialSize
        '
        Me.lblBatchInitialSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBatchInitialSize.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblBatchInitialSize.Location = New System.Drawing.Point(192, 58)
        Me.lblBatchInitialSize.Name = "lblBatchInitialSize"
        Me.lblBatchInitialSize.Size = New System.Drawing.Size(252, 16)
        Me.lblBatchInitialSize.TabIndex = 8
        Me.lblBatchInitialSize.Text = "(Initial file size will be 0 MB)"
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(8, 58)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(112, 16)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "&Initial number of blocks"
        '
        'cboBatchSizeMagnitude
        '
        Me.cboBatchSizeMagnitude.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboBatchSizeMagnitude.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBatchSizeMagnitude.Location = New System.Drawing.Point(184, 32)
        Me.cboBatchSizeMagnitude.Name = "cboBatchSizeMagnitude"
        Me.cboBatchSizeMagnitude.Size = New System.Drawing.Size(52, 22)
        Me.cboBatchSizeMagnitude.TabIndex = 5
        '
        'txtBatchBlockSize
        '
        Me.txtBatchBlockSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBatchBlockSize.Location = New System.Drawing.Point(128, 32)
        Me.txtBatchBlockSize.Name = "txtBatchBlockSize"
        Me.txtBatchBlockSize.Size = New System.Drawing.Size(48, 20)
        Me.txtBatchBlockSize.TabIndex = 4
        Me.txtBatchBlockSize.Text = "2"
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(8, 35)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 16)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Block &Size"
        '
        'cmdBatchBench
        '
        Me.cmdBatchBench.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBatchBench.Location = New System.Drawing.Point(128, 128)
        Me.cmdBatchBench.Name = "cmdBatchBench"
        Me.cmdBatchBench.Size = New System.Drawing.Size(80, 23)
        Me.cmdBatchBench.TabIndex = 14
        Me.cmdBatchBench.Text = "Start &Bench"
        '
        'cmdBatchSelectFile
        '
        Me.cmdBatchSelectFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBatchSelectFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBatchSelectFile.Location = New System.Drawing.Point(416, 8)
        Me.cmdBatchSelectFile.Name = "cmdBatchSelectFile"
        Me.cmdBatchSelectFile.Size = New System.Drawing.Size(24, 23)
        Me.cmdBatchSelectFile.TabIndex = 2
        Me.cmdBatchSelectFile.Text = "..."
        '
        'txtBatchFileName
        '
        Me.txtBatchFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBatchFileName.Location = New System.Drawing.Point(128, 8)
        Me.txtBatchFileName.Name = "txtBatchFileName"
        Me.txtBatchFileName.Size = New System.Drawing.Size(280, 20)
        Me.txtBatchFileName.TabIndex = 1
        Me.txtBatchFileName.Text = "c:\test"
        '
        'Label5
        '
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(8, 11)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 16)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "&Destination File"
        '
        'txtOutput
        '
        Me.txtOutput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutput.Location = New System.Drawing.Point(8, 200)
        Me.txtOutput.Multiline = True
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtOutput.Size = New System.Drawing.Size(456, 208)
        Me.txtOutput.TabIndex = 2
        Me.txtOutput.Text = ""
        Me.txtOutput.WordWrap = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 438)
        Me.Controls.Add(Me.txtOutput)
        Me.Controls.Add(Me.tabBench)
        Me.Controls.Add(Me.sbInfo)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(11, 49)
        Me.Menu = Me.mnuMain
        Me.MinimumSize = New System.Drawing.Size(472, 363)
        Me.Name = "frmMain"
        Me.Text = "Disk Bench"
        CType(Me.Info, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabBench.ResumeLayout(False)
        Me.tabCopyFile.ResumeLayout(False)
        Me.tabCreateFile.ResumeLayout(False)
        CType(Me.numBlocks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabReadFile.ResumeLayout(False)
        Me.tabBatch.ResumeLayout(False)
        CType(Me.numBatchIncrements, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBatchIncrease, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBatchInitialBlocks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    #End Region

End Class

End Namespace
