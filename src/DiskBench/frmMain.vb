' Main window of a disk benchmark tool that times file copies, file creation, file reading and a
' batch of steadily growing file creations, and that can also run a copy benchmark unattended from
' the command line. Each benchmark builds a local DiskBenchmarks object and either calls it
' directly with its LogText and LogStatus events wired to AddText and UpdateStatusBar, or gives it
' parameters and runs it on background threads. For threaded runs, the UI thread polls each
' object's State every 200 ms until every started thread reports Stopped, then prints its Result.
' When the arguments hold COPYFILE or COPYDIR, Load starts an Execute thread that reads SOURCE,
' DESTINATION and OUTPUT, runs one copy benchmark with file logging, and then ends the process.
' Every size label is recalculated whenever one of its inputs changes.
Option Strict On
Option Explicit On 

Imports System.IO

Namespace DiskBench

''' <summary>
''' Form state is limited to the two fields below plus ShownOnce; every DiskBenchmarks object and
''' every thread lives only inside the handler that runs it.
''' </summary>
Friend Class frmMain

    #Region "Local variables"
    ''' <summary>
    ''' Set by the constructor; its AH member answers every argument check in Load, Execute and the
    ''' command-line routines, and it also shows the about box.
    ''' </summary>
    Private MyAppl As Application
    ''' <summary>
    ''' Used only to center the form in Load.
    ''' </summary>
    Private SY As SysUtilities
    #End Region

    #Region "Constructors/Destructors"
    ''' <summary>
    ''' InitializeComponent must run before any control is touched; the two fields are filled
    ''' afterwards but before Load, which reads both of them.
    ''' </summary>
    Public Sub New(ByRef objA As Application)
        MyBase.New()

        InitializeComponent()
        MyAppl = objA
        SY = New SysUtilities()

    End Sub
    #End Region


    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Try
            '-- Center the form
            Call SY.CenterForm(Me)

            '-- Create class which checks online for new version
            Dim VersionCheck As VersionCheck = New VersionCheck()

            '-- Verify if monthly version check is activated
            mnuToolsCheckForUpdatesEveryMonth.Checked = VersionCheck.GetMonthlyVersionCheck(False)

            '-- Set form caption
            Me.Text = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name

            'Setup File create
            cboSizeMagnitude.Items.Add("KB")
            cboSizeMagnitude.Items.Add("MB")
            cboSizeMagnitude.Items.Add("GB")
            ' Index 1 is MB. The size calculation multiplies by 1024 once for each index step plus
            ' one, so the item order KB, MB, GB is what makes the byte math correct.
            cboSizeMagnitude.SelectedIndex = 1
            ' Setting SelectedIndex may already have fired the change handler; this call fills
            ' lblFileSize from the default inputs either way.
            CalculateFileSize()

            'Setup batch file create
            cboBatchSizeMagnitude.Items.Add("KB")
            cboBatchSizeMagnitude.Items.Add("MB")
            cboBatchSizeMagnitude.Items.Add("GB")
            ' Uses the same index-to-unit rule as the single-file combo: CalculateBatchFileSize
            ' applies the factor 1024 a total of SelectedIndex + 1 times.
            cboBatchSizeMagnitude.SelectedIndex = 1
            CalculateBatchFileSize()

            '-- Check for commandline and execute routine when commandline
            If (MyAppl.AH.CheckArgumentKey("COPYFILE") Or MyAppl.AH.CheckArgumentKey("COPYDIR")) Then
                ' Command-line run: the copy benchmark goes to a worker thread so Load can return
                ' and the form can appear while the work goes on. Both keys are tested with Or; if
                ' both are given, Execute picks COPYFILE.
                Call StartExecThread()
            End If
        Catch ex As Exception
            ' Err.Number and Err.Description are the VB runtime's view of the caught exception,
            ' and reflection supplies the method name. The same message pattern is used by every
            ' handler in this form.
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Set on the first Activated event so the version-check thread starts once, not on every
    ''' reactivation.
    ''' </summary>
    Dim ShownOnce As Boolean
    ''' <summary>
    ''' Activated fires each time the window regains focus; the flag limits this work to the first
    ''' time, when the form is already on screen.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        'Do things that should only be done once the form is visible here 
        If Not ShownOnce Then
            ShownOnce = True
            Cursor.Current = Cursors.WaitCursor
            ' DoEvents lets the wait cursor and any pending paints show before the thread is
            ' created.
            System.Windows.Forms.Application.DoEvents()

            '-- Start new thread to check for new versions silently
            Dim VersionCheck As VersionCheck = New VersionCheck()
            Dim CheckNewVersionThread As Threading.Thread
            CheckNewVersionThread = New Threading.Thread(AddressOf VersionCheck.ScheduleCheckNewVersion)
            ' As a background thread, it does not keep the process alive if the form closes while
            ' the check is still running.
            CheckNewVersionThread.IsBackground = True
            CheckNewVersionThread.Start()

            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub frmMain_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    End Sub

    ''' <summary>
    ''' Routes the menu item's Popup event to the same code as Click, so either event closes the
    ''' form.
    ''' </summary>
    Public Sub mnuFileExit_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Popup
        Call mnuFileExit_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuFileExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Same pairing as for Exit: Popup and Click both show the about box.
    ''' </summary>
    Public Sub mnuHelpAbout_Popup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpAbout.Popup
        Call mnuHelpAbout_Click(eventSender, eventArgs)
    End Sub
    Public Sub mnuHelpAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpAbout.Click
        MyAppl.ShowAboutBox()
    End Sub

    ''' <summary>
    ''' Unlike the silent check started in Activated, this one runs on the UI thread, so the form
    ''' waits for it; Finally restores the cursor even if the check throws.
    ''' </summary>
    Private Sub mnuToolsCheckForUpdatesNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsCheckForUpdatesNow.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            '-- Open instance of VersionCheck class
            Dim VersionCheck As VersionCheck = New VersionCheck()
            Call VersionCheck.CheckNewVersion(True)
        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' The check mark is flipped first and its new value is what gets stored, so the menu and the
    ''' stored setting agree after any call that does not throw.
    ''' </summary>
    Private Sub mnuToolsCheckForUpdatesEveryMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsCheckForUpdatesEveryMonth.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            '-- Toggle checked status
            mnuToolsCheckForUpdatesEveryMonth.Checked = (Not (mnuToolsCheckForUpdatesEveryMonth.Checked))
            '-- Open instance of VersionCheck class
            Dim VersionCheck As VersionCheck = New VersionCheck()
            Call VersionCheck.SetMonthlyVersionCheck(mnuToolsCheckForUpdatesEveryMonth.Checked)
        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Appends one line plus CrLf to the output box. It is the target of LogText in the copy
    ''' benchmarks and is also called directly for start and end markers.
    ''' </summary>
    Public Sub AddText(ByVal p_strText As String)
        ' A command-line run logs from its worker thread; the controls are used on their own thread.
        If Me.InvokeRequired Then
            ' Invoke is synchronous: the worker waits until the line is appended, so lines keep
            ' their order. Exit Sub stops the worker from falling through to the control code
            ' itself.
            Me.Invoke(New Action(Of String)(AddressOf AddText), p_strText)
            Exit Sub
        End If
        Try
            ' During cmdCopyFileBench the benchmark runs on the UI thread, so DoEvents on each
            ' logged line is what lets the window repaint and respond mid-run.
            Me.txtOutput.AppendText(p_strText + ControlChars.CrLf)
            '-- Yield to make sure the system stays responsive
            System.Windows.Forms.Application.DoEvents()
        Catch
            ' If appending fails, the box is reset to just this line rather than dropping it.
            Me.txtOutput.Text = p_strText
        End Try
    End Sub

    ''' <summary>
    ''' Writes the first status-bar panel, marshalling to the UI thread the same way AddText does.
    ''' The polling loops call it every 200 ms while the UI thread otherwise sleeps, so the Refresh
    ''' in Finally forces an immediate repaint. Errors setting the text are ignored, and the repaint
    ''' still happens.
    ''' </summary>
    Public Sub UpdateStatusBar(ByVal strText As String)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String)(AddressOf UpdateStatusBar), strText)
            Exit Sub
        End If
        Try
            sbInfo.Panels(0).Text = strText
        Catch
        Finally
            sbInfo.Refresh()
        End Try
    End Sub


    ''' <summary>
    ''' Called from Load only in command-line mode. It disables the benchmark tabs so no GUI
    ''' benchmark can start alongside the copy, then starts Execute on a named background thread.
    ''' </summary>
    Private Sub StartExecThread()
        Try
            tabBench.Enabled = False

            Threading.Thread.Sleep(100)

            Dim ExecThread As Threading.Thread = _
                New Threading.Thread( _
                    New Threading.ThreadStart(AddressOf Execute))
            ' As a background thread, it does not hold the process open if the form is closed
            ' before the copy finishes.
            ExecThread.IsBackground = True
            ExecThread.Name = "Execute"
            ExecThread.Start()
        Catch ex As Exception
            MsgBox(Me.GetType().FullName & ".StartExecThread: " & CStr(Err.Number) & ": " & Err.Description)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Worker-thread body for command-line mode. COPYFILE is tested first, so it wins when both
    ''' keys are present.
    ''' </summary>
    Private Sub Execute()
        Try
            ' The cursor belongs to the UI thread, so it is set through Invoke, which waits until
            ' the change is made.
            Me.Invoke(New MethodInvoker(Sub() Cursor = Cursors.WaitCursor))

            If (MyAppl.AH.CheckArgumentKey("COPYFILE")) Then
                Call CMDFileCopy()
            ElseIf (MyAppl.AH.CheckArgumentKey("COPYDIR")) Then
                Call CMDDirCopy()
            End If

        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            ' Both copy routines end the process inside their own Finally blocks. This cursor
            ' reset and the End below are therefore reached only when neither routine runs.
            Me.Invoke(New MethodInvoker(Sub() Cursor = Cursors.Default))
            End
        End Try
    End Sub


    ''' <summary>
    ''' Command-line file copy benchmark. SOURCE, DESTINATION and OUTPUT must each be present and
    ''' non-empty. A missing key leaves its string as Nothing, which VB compares equal to "", so
    ''' both cases produce the same message. Every exit, including the early Return False, passes
    ''' through Finally, whose End terminates the process, so the caller never receives the Boolean.
    ''' </summary>
    Private Function CMDFileCopy() As Boolean

        Dim DiskBenchmark As DiskBenchmarks = New DiskBenchmarks()
        Try
            Dim strSource As String
            Dim strDestination As String
            Dim strOutput As String


            If (MyAppl.AH.CheckArgumentKey("SOURCE")) Then
                strSource = MyAppl.AH.GetArgumentKey("SOURCE").ArgumentValue()
            End If
            If (strSource = "") Then
                MsgBox("Specify source file!")
                Return (False)
            End If

            If (MyAppl.AH.CheckArgumentKey("DESTINATION")) Then
                strDestination = MyAppl.AH.GetArgumentKey("DESTINATION").ArgumentValue()
            End If
            If (strDestination = "") Then
                MsgBox("Specify destination file!")
                Return (False)
            End If

            If (MyAppl.AH.CheckArgumentKey("OUTPUT")) Then
                strOutput = MyAppl.AH.GetArgumentKey("OUTPUT").ArgumentValue()
            End If
            If (strOutput = "") Then
                MsgBox("Specify output file!")
                Return (False)
            End If

            '-- Start file logging
            Dim Log As Logger = New Logger(strOutput, True, False)

            Call AddText("Copy File Bench started..." + ControlChars.CrLf)

            '-- Add handler for text output
            AddHandler DiskBenchmark.LogText, AddressOf AddText
            ' The same LogText event feeds both the screen and the log file, so both handlers
            ' receive every line the benchmark raises.
            AddHandler DiskBenchmark.LogText, AddressOf Log.AddEntrySub
            ' Status text goes to the status bar. Unlike the GUI path, which passes
            ' chkKill.Checked, this run calls FileCopyBench with True as the third argument.
            AddHandler DiskBenchmark.LogStatus, AddressOf UpdateStatusBar

            '-- Run benchmark
            Call DiskBenchmark.FileCopyBench(strSource, strDestination, True)

            '-- Remove handlers
            RemoveHandler DiskBenchmark.LogStatus, AddressOf UpdateStatusBar
            ' The log handler is detached before Dispose, so no later line can reach a disposed
            ' logger; the screen handler is removed last.
            RemoveHandler DiskBenchmark.LogText, AddressOf Log.AddEntrySub
            Log.Dispose()
            RemoveHandler DiskBenchmark.LogText, AddressOf AddText

        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Call AddText("Copy File Bench ended" + ControlChars.CrLf)
            ' A full collection runs after the copy; the End that follows then stops the process
            ' whatever the outcome.
            System.GC.Collect()
            End
        End Try
    End Function


    ''' <summary>
    ''' Same flow as CMDFileCopy, with the same three argument keys and the same validation, but it
    ''' runs DirCopyBench. It too ends the process in Finally on every path.
    ''' </summary>
    Private Function CMDDirCopy() As Boolean

        Dim DiskBenchmark As DiskBenchmarks = New DiskBenchmarks()
        Try
            Dim strSource As String
            Dim strDestination As String
            Dim strOutput As String


            If (MyAppl.AH.CheckArgumentKey("SOURCE")) Then
                strSource = MyAppl.AH.GetArgumentKey("SOURCE").ArgumentValue()
            End If
            If (strSource = "") Then
                MsgBox("Specify source file!")
                Return (False)
            End If

            If (MyAppl.AH.CheckArgumentKey("DESTINATION")) Then
                strDestination = MyAppl.AH.GetArgumentKey("DESTINATION").ArgumentValue()
            End If
            If (strDestination = "") Then
                MsgBox("Specify destination file!")
                Return (False)
            End If

            If (MyAppl.AH.CheckArgumentKey("OUTPUT")) Then
                strOutput = MyAppl.AH.GetArgumentKey("OUTPUT").ArgumentValue()
            End If
            If (strOutput = "") Then
                MsgBox("Specify output file!")
                Return (False)
            End If

            '-- Start file logging
            Dim Log As Logger = New Logger(strOutput, True, False)

            Call AddText("Copy Dir Bench started..." + ControlChars.CrLf)

            '-- Add handler for text output
            AddHandler DiskBenchmark.LogText, AddressOf AddText
            AddHandler DiskBenchmark.LogText, AddressOf Log.AddEntrySub
            AddHandler DiskBenchmark.LogStatus, AddressOf UpdateStatusBar

            '-- Run benchmark
            Call DiskBenchmark.DirCopyBench(strSource, strDestination, True)

            '-- Remove handlers
            RemoveHandler DiskBenchmark.LogStatus, AddressOf UpdateStatusBar
            ' Same order as in CMDFileCopy: detach the log handler first, then dispose the logger.
            RemoveHandler DiskBenchmark.LogText, AddressOf Log.AddEntrySub
            Log.Dispose()
            RemoveHandler DiskBenchmark.LogText, AddressOf AddText

        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Call AddText("Copy File Bench ended" + ControlChars.CrLf)
            System.GC.Collect()
            End
        End Try
    End Function


#Region "Copy File"
    ''' <summary>
    ''' Lets the user pick an existing source file. When the box already holds a path,
    ''' StringUtilities splits it so the dialog opens in that folder with that name preselected. The
    ''' text box changes only on OK.
    ''' </summary>
    Private Sub cmdSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSource.Click
        Dim Path As StringUtilities = New StringUtilities
        Try
            Cursor = Cursors.WaitCursor
            Dim dlgOpen As OpenFileDialog = New OpenFileDialog()
            dlgOpen.ValidateNames = True
            dlgOpen.CheckFileExists = True
            dlgOpen.Multiselect = False
            If (Trim(txtSource.Text) <> "") Then
                dlgOpen.InitialDirectory = Path.ExtractPath(txtSource.Text)
                dlgOpen.FileName = Path.ExtractFilename(txtSource.Text)
            End If
            Dim dlgResult As DialogResult = dlgOpen.ShowDialog()
            If (dlgResult = DialogResult.OK) Then
                Me.txtSource.Text = dlgOpen.FileName
            End If
        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Save dialog for the copy target, with an overwrite prompt. When no destination exists yet it
    ''' proposes the source file's name but leaves the starting folder to the dialog's default.
    ''' </summary>
    Private Sub cmdDestionation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDestionation.Click
        Dim Path As StringUtilities = New StringUtilities
        Try
            Cursor = Cursors.WaitCursor
            Dim dlgSave As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
            dlgSave.ValidateNames = True
            dlgSave.OverwritePrompt = True
            dlgSave.CheckPathExists = True
            If (Trim(txtDestionation.Text) <> "") Then
                dlgSave.InitialDirectory = Path.ExtractPath(txtDestionation.Text)
                dlgSave.FileName = Path.ExtractFilename(txtDestionation.Text)
            ElseIf (Trim(txtSource.Text) <> "") Then
                dlgSave.FileName = Path.ExtractFilename(txtSource.Text)
            End If
            Dim dlgResult As DialogResult = dlgSave.ShowDialog()
            If (dlgResult = DialogResult.OK) Then
                Me.txtDestionation.Text = dlgSave.FileName
            End If
        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Runs the copy benchmark directly on the UI thread, so the form only responds through the
    ''' DoEvents in AddText while it runs. tabBatch stays disabled for the whole run and is
    ''' re-enabled in Finally, even on error.
    ''' </summary>
    Private Sub cmdCopyFileBench_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyFileBench.Click
        Dim DiskBenchmark As DiskBenchmarks = New DiskBenchmarks()
        Try
            Cursor = Cursors.WaitCursor

            tabBatch.Enabled = False

            Call AddText("Copy File Bench started..." + ControlChars.CrLf)

            '-- Add handler for text output
            AddHandler DiskBenchmark.LogText, AddressOf AddText
            AddHandler DiskBenchmark.LogStatus, AddressOf UpdateStatusBar

            '-- Run benchmark
            Call DiskBenchmark.FileCopyBench(txtSource.Text, txtDestionation.Text, chkKill.Checked)

            '-- Remove handlers
            RemoveHandler DiskBenchmark.LogStatus, AddressOf UpdateStatusBar
            RemoveHandler DiskBenchmark.LogText, AddressOf AddText

        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Call AddText("Copy File Bench ended" + ControlChars.CrLf)
            System.GC.Collect()
            tabBatch.Enabled = True
            Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "Create Files"
    ''' <summary>
    ''' Chooses the first target for the create benchmark, suggesting DiskBench1.bin when the box is
    ''' empty.
    ''' </summary>
    Private Sub cmdNewFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewFile.Click
        Dim Path As StringUtilities = New StringUtilities
        Try
            Cursor = Cursors.WaitCursor
            Dim dlgSave As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
            dlgSave.ValidateNames = True
            dlgSave.OverwritePrompt = True
            dlgSave.CheckPathExists = True
            If (Trim(txtNewFileName.Text) <> "") Then
                dlgSave.InitialDirectory = Path.ExtractPath(txtNewFileName.Text)
                dlgSave.FileName = Path.ExtractFilename(txtNewFileName.Text)
            Else
                dlgSave.FileName = "DiskBench1.bin"
            End If
            Dim dlgResult As DialogResult = dlgSave.ShowDialog()
            If (dlgResult = DialogResult.OK) Then
                Me.txtNewFileName.Text = dlgSave.FileName
            End If
        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Same as cmdNewFile for the second thread's target, suggesting DiskBench2.bin.
    ''' </summary>
    Private Sub cmdNewFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewFile2.Click
        Dim Path As StringUtilities = New StringUtilities
        Try
            Cursor = Cursors.WaitCursor
            Dim dlgSave As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
            dlgSave.ValidateNames = True
            dlgSave.OverwritePrompt = True
            dlgSave.CheckPathExists = True
            If (Trim(txtNewFileName2.Text) <> "") Then
                dlgSave.InitialDirectory = Path.ExtractPath(txtNewFileName2.Text)
                dlgSave.FileName = Path.ExtractFilename(txtNewFileName2.Text)
            Else
                dlgSave.FileName = "DiskBench2.bin"
            End If
            Dim dlgResult As DialogResult = dlgSave.ShowDialog()
            If (dlgResult = DialogResult.OK) Then
                Me.txtNewFileName2.Text = dlgSave.FileName
            End If
        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Creates one or two files at the same time. Each DiskBenchmarks object gets its target, the
    ''' remove flag, the byte size from CalculateFileSize and the block count, then runs
    ''' CreateFileBench on its own background thread. The UI thread then polls, showing the State
    ''' strings, until every started thread is Stopped, and prints each Result. The validation exits
    ''' still pass through Finally, so the tab is re-enabled and the ended line is logged even when
    ''' nothing ran.
    ''' </summary>
    Private Sub cmdCreateBench_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateBench.Click
        Dim DiskBenchmark1 As DiskBenchmarks = New DiskBenchmarks()
        Dim DiskBenchmark2 As DiskBenchmarks = New DiskBenchmarks()
        Dim TwoThreads As Boolean = False
        Dim bolAllDone As Boolean = False
        Try
            Cursor = Cursors.WaitCursor

            tabBatch.Enabled = False

            Call AddText("Starting Create File Bench..." + ControlChars.CrLf)

            TwoThreads = chkTwoThreads.Checked

            'Verify that the destination have been entered
            If (Trim(txtNewFileName.Text) = "") Then
                txtNewFileName.Focus()
                MsgBox("Please specify a destination!")
                Exit Sub
            End If
            If (TwoThreads) Then
                If (Trim(txtNewFileName2.Text) = "") Then
                    txtNewFileName2.Focus()
                    MsgBox("Please specify a destination!")
                    Exit Sub
                End If
                ' Identical paths, compared after trimming, are rejected so each thread writes its
                ' own file.
                If (Trim(txtNewFileName2.Text) = Trim(txtNewFileName.Text)) Then
                    txtNewFileName2.Focus()
                    MsgBox("Please specify different destination files!")
                    Exit Sub
                End If
            End If

            Dim CreateFileThread1 As Threading.Thread
            ' CalculateFileSize also refreshes lblFileSize. It returns 0 when the block size text
            ' does not convert, and that 0 is passed on as the size.
            DiskBenchmark1.SetCreateFileBenchParams(txtNewFileName.Text, chkRemove.Checked, Me.CalculateFileSize, CType(Me.numBlocks.Value, Integer))
            CreateFileThread1 = New Threading.Thread(AddressOf DiskBenchmark1.CreateFileBench)
            CreateFileThread1.Name = "CreateFileBench1"
            CreateFileThread1.IsBackground = True
            Dim CreateFileThread2 As Threading.Thread
            If (TwoThreads) Then
                DiskBenchmark2.SetCreateFileBenchParams(txtNewFileName2.Text, chkRemove.Checked, Me.CalculateFileSize, CType(Me.numBlocks.Value, Integer))
                CreateFileThread2 = New Threading.Thread(AddressOf DiskBenchmark2.CreateFileBench)
                CreateFileThread2.Name = "CreateFileBench2"
                CreateFileThread2.IsBackground = True
                ' The second thread starts before the first, so both are running before polling
                ' begins.
                CreateFileThread2.Start()
            End If
            CreateFileThread1.Start()
            '-- Run benchmarks
            While bolAllDone = False
                If (TwoThreads) Then
                    UpdateStatusBar(DiskBenchmark1.State + " / " + DiskBenchmark2.State)
                    ' And evaluates both sides. CreateFileThread2 is assigned only when TwoThreads
                    ' is set, which is exactly when this branch reads it.
                    bolAllDone = ((CreateFileThread1.ThreadState = System.Threading.ThreadState.Stopped) And (CreateFileThread2.ThreadState = System.Threading.ThreadState.Stopped))
                Else
                    UpdateStatusBar(DiskBenchmark1.State)
                    bolAllDone = (CreateFileThread1.ThreadState = System.Threading.ThreadState.Stopped)
                End If
                ' The sleep blocks the UI thread between polls, so the Refresh inside
                ' UpdateStatusBar is what keeps the status text current.
                System.Threading.Thread.Sleep(200)
            End While

            '-- Show result
            Call AddText(DiskBenchmark1.Result + ControlChars.CrLf)
            If (TwoThreads) Then
                Call AddText(DiskBenchmark2.Result + ControlChars.CrLf)
            End If

        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Call UpdateStatusBar("")
            Call AddText("Create File Bench ended" + ControlChars.CrLf)
            System.GC.Collect()
            tabBatch.Enabled = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Converts the block size text to bytes by multiplying by 1024 a total of SelectedIndex + 1
    ''' times, then by numBlocks, and writes a summary to lblFileSize. Example: 4 MB and 10 blocks
    ''' give 4 × 1048576 × 10 = 41943040 bytes, shown as 40 MB. With no selection (index -1) the
    ''' loop does not run, so the text counts as bytes. If the text is not a number, CLng throws,
    ''' the empty Catch swallows it, the label keeps its old text and the function returns 0.
    ''' </summary>
    Private Function CalculateFileSize() As Long
        Try
            Dim lngSize As Long
            lngSize = CLng(txtBlockSize.Text)
            For intCount As Integer = 0 To cboSizeMagnitude.SelectedIndex
                lngSize = lngSize * 1024
            Next

            ' Long times Decimal yields a Decimal, and Option Strict requires the explicit CLng to
            ' bring it back to Long.
            lngSize = CLng(lngSize * Me.numBlocks.Value)
            Me.lblFileSize.Text = "(File size will be " + GetSize(lngSize) + "; " + txtBlockSize.Text + " " + cboSizeMagnitude.Text + " * " + Me.numBlocks.Value.ToString + " blocks)"
            Return lngSize
        Catch
        End Try
    End Function

    Private Sub numBlocks_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numBlocks.ValueChanged
        CalculateFileSize()
    End Sub


    Private Sub txtBlockSize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBlockSize.TextChanged
        CalculateFileSize()
    End Sub


    Private Sub cboSizeMagnitude_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSizeMagnitude.SelectedIndexChanged
        CalculateFileSize()
    End Sub


    Private Sub cboSizeMagnitude_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSizeMagnitude.LostFocus
        CalculateFileSize()
    End Sub

    ''' <summary>
    ''' Enables the second target only in two-thread mode. Unchecking also clears that path, so
    ''' turning the option back on starts with an empty box.
    ''' </summary>
    Private Sub chkTwoThreads_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTwoThreads.CheckedChanged
        Try
            Dim bolEnabled As Boolean

            bolEnabled = chkTwoThreads.Checked
            txtNewFileName2.Enabled = bolEnabled
            cmdNewFile2.Enabled = bolEnabled
            If (bolEnabled = False) Then
                txtNewFileName2.Text = ""
            End If

        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally

        End Try
    End Sub
#End Region

#Region "Read File"
    ''' <summary>
    ''' Picks an existing, non-empty file to read. The FileInfo checks repeat the dialog's existence
    ''' check and add a zero-length rejection. Either warning exits before the text box is updated,
    ''' and the outer Finally still restores the cursor.
    ''' </summary>
    Private Sub cmdRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead.Click
        Try
            Cursor = Cursors.WaitCursor
            Dim dlgOpen As OpenFileDialog = New OpenFileDialog()
            dlgOpen.ValidateNames = True
            dlgOpen.CheckFileExists = True
            dlgOpen.Multiselect = False
            If (Trim(txtReadSourceFile.Text) <> "") Then
                Dim Path As StringUtilities = New StringUtilities
                dlgOpen.InitialDirectory = Path.ExtractPath(txtReadSourceFile.Text)
                dlgOpen.FileName = Path.ExtractFilename(txtReadSourceFile.Text)
            End If
            Dim dlgResult As DialogResult = dlgOpen.ShowDialog()
            If (dlgResult = DialogResult.OK) Then
                Try
                    Dim File As System.IO.FileInfo = New System.IO.FileInfo(dlgOpen.FileName)
                    If (Not File.Exists) Then
                        MessageBox.Show("Sorry. It seems that the file doesn't exist yet!", "No existing file selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If (File.Length = 0) Then
                        MessageBox.Show("Sorry. Diskbench doesn't read 0 byte files", "No 0 byte files allowed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Me.txtReadSourceFile.Text = dlgOpen.FileName
                Finally

                End Try
            End If
        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Same selection and checks as cmdRead_Click, for the second read thread's file.
    ''' </summary>
    Private Sub cmdRead2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead2.Click
        Try
            Cursor = Cursors.WaitCursor
            Dim dlgOpen As OpenFileDialog = New OpenFileDialog()
            dlgOpen.ValidateNames = True
            dlgOpen.CheckFileExists = True
            dlgOpen.Multiselect = False
            If (Trim(txtReadSourceFile2.Text) <> "") Then
                Dim Path As StringUtilities = New StringUtilities
                dlgOpen.InitialDirectory = Path.ExtractPath(txtReadSourceFile2.Text)
                dlgOpen.FileName = Path.ExtractFilename(txtReadSourceFile2.Text)
            End If
            Dim dlgResult As DialogResult = dlgOpen.ShowDialog()
            If (dlgResult = DialogResult.OK) Then
                Try
                    Dim File As System.IO.FileInfo = New System.IO.FileInfo(dlgOpen.FileName)
                    If (Not File.Exists) Then
                        MessageBox.Show("Sorry. It seems that the file doesn't exist yet!", "No existing file selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If (File.Length = 0) Then
                        MessageBox.Show("Sorry. Diskbench doesn't read 0 byte files", "No 0 byte files allowed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Me.txtReadSourceFile2.Text = dlgOpen.FileName
                Finally

                End Try
            End If
        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Same enable-and-clear rule as chkTwoThreads, applied to the second read file.
    ''' </summary>
    Private Sub chkTwoReadThreads_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTwoReadThreads.CheckedChanged
        Try
            Dim bolEnabled As Boolean

            bolEnabled = chkTwoReadThreads.Checked
            txtReadSourceFile2.Enabled = bolEnabled
            cmdRead2.Enabled = bolEnabled
            If (bolEnabled = False) Then
                txtReadSourceFile2.Text = ""
            End If

        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Reads one or two files at the same time, using the same start-then-poll scheme as
    ''' cmdCreateBench. Both threads use the block size from txtReadBlockSize, converted with Val,
    ''' which parses only leading digits: "64k" becomes 64 and non-numeric text becomes 0. Unlike
    ''' the create benchmark, the two files are not required to differ.
    ''' </summary>
    Private Sub cmdReadBench_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReadBench.Click
        Dim DiskBenchmark1 As DiskBenchmarks = New DiskBenchmarks()
        Dim DiskBenchmark2 As DiskBenchmarks = New DiskBenchmarks()
        Dim TwoThreads As Boolean = False
        Dim bolAllDone As Boolean = False
        Try
            Cursor = Cursors.WaitCursor

            tabBatch.Enabled = False

            Call AddText("Read File Bench started..." + ControlChars.CrLf)

            TwoThreads = chkTwoReadThreads.Checked

            'Verify that a file have been selected
            If (Trim(txtReadSourceFile.Text) = "") Then
                txtReadSourceFile.Focus()
                MsgBox("Please specify a file!")
                Exit Sub
            End If

            ' AndAlso skips the second-file check entirely in single-thread mode.
            If ((TwoThreads) AndAlso (Trim(txtReadSourceFile2.Text) = "")) Then
                txtReadSourceFile2.Focus()
                MsgBox("Please specify a file!")
                Exit Sub
            End If


            Dim ReadFileThread1 As Threading.Thread
            DiskBenchmark1.SetReadFileBenchParams(txtReadSourceFile.Text, CInt(Val(txtReadBlockSize.Text)))
            ReadFileThread1 = New Threading.Thread(AddressOf DiskBenchmark1.ReadFileBench)
            ReadFileThread1.Name = "ReadFileBench1"
            ReadFileThread1.IsBackground = True
            Dim ReadFileThread2 As Threading.Thread
            If (TwoThreads) Then
                DiskBenchmark2.SetReadFileBenchParams(txtReadSourceFile2.Text, CInt(Val(txtReadBlockSize.Text)))
                ReadFileThread2 = New Threading.Thread(AddressOf DiskBenchmark2.ReadFileBench)
                ReadFileThread2.Name = "ReadFileBench2"
                ReadFileThread2.IsBackground = True
                ReadFileThread2.Start()
            End If
            ReadFileThread1.Start()

            '-- Run benchmarks
            While bolAllDone = False
                If (TwoThreads) Then
                    UpdateStatusBar(DiskBenchmark1.State + " / " + DiskBenchmark2.State)
                    ' As in the create benchmark, ReadFileThread2 is read only in the branch where
                    ' it was assigned and started.
                    bolAllDone = ((ReadFileThread1.ThreadState = System.Threading.ThreadState.Stopped) And (ReadFileThread2.ThreadState = System.Threading.ThreadState.Stopped))
                Else
                    UpdateStatusBar(DiskBenchmark1.State)
                    bolAllDone = (ReadFileThread1.ThreadState = System.Threading.ThreadState.Stopped)
                End If
                System.Threading.Thread.Sleep(200)
            End While

            '-- Show result
            Call AddText(DiskBenchmark1.Result + ControlChars.CrLf)
            If (TwoThreads) Then
                Call AddText(DiskBenchmark2.Result + ControlChars.CrLf)
            End If

        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Call UpdateStatusBar("")
            Call AddText("Read File Bench ended" + ControlChars.CrLf)
            System.GC.Collect()
            tabBatch.Enabled = True
            Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "Batch Create File"
    ''' <summary>
    ''' Chooses the single path that every round of the batch benchmark writes to, suggesting
    ''' DiskBench.bin when the box is empty.
    ''' </summary>
    Private Sub cmdBatchSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBatchSelectFile.Click
        Dim Path As StringUtilities = New StringUtilities
        Try
            Cursor = Cursors.WaitCursor
            Dim dlgSave As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
            dlgSave.ValidateNames = True
            dlgSave.OverwritePrompt = True
            dlgSave.CheckPathExists = True
            If (Trim(txtBatchFileName.Text) <> "") Then
                dlgSave.InitialDirectory = Path.ExtractPath(txtBatchFileName.Text)
                dlgSave.FileName = Path.ExtractFilename(txtBatchFileName.Text)
            Else
                dlgSave.FileName = "DiskBench.bin"
            End If
            Dim dlgResult As DialogResult = dlgSave.ShowDialog()
            If (dlgResult = DialogResult.OK) Then
                Me.txtBatchFileName.Text = dlgSave.FileName
            End If
        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Each batch input, through both ValueChanged and KeyUp, calls CalculateBatchFileSize, so the
    ''' initial and last size labels follow every edit.
    ''' </summary>
    Private Sub txtBatchBlockSize_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBatchBlockSize.TextChanged
        CalculateBatchFileSize()
    End Sub

    Private Sub cboBatchSizeMagnitude_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBatchSizeMagnitude.SelectedIndexChanged
        CalculateBatchFileSize()
    End Sub

    Private Sub cboBatchSizeMagnitude_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBatchSizeMagnitude.LostFocus
        CalculateBatchFileSize()
    End Sub

    Private Sub numBatchInitialBlocks_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numBatchInitialBlocks.ValueChanged
        CalculateBatchFileSize()
    End Sub

    Private Sub numBatchInitialBlocks_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles numBatchInitialBlocks.KeyUp
        CalculateBatchFileSize()
    End Sub

    Private Sub numBatchIncrease_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numBatchIncrease.ValueChanged
        CalculateBatchFileSize()
    End Sub

    Private Sub numBatchIncrease_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles numBatchIncrease.KeyUp
        CalculateBatchFileSize()
    End Sub

    Private Sub numBatchIncrements_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numBatchIncrements.ValueChanged
        CalculateBatchFileSize()
    End Sub

    Private Sub numBatchIncrements_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles numBatchIncrements.KeyUp
        CalculateBatchFileSize()
    End Sub

    ''' <summary>
    ''' Block bytes are the block text multiplied by 1024 a total of SelectedIndex + 1 times. The
    ''' initial file is block bytes × initial blocks. Round k (counting from 0) adds k × increase
    ''' blocks, so the last round, k = increments − 1, holds (increase × (increments − 1) + initial)
    ''' blocks. Example: 1 MB blocks, 10 initial, increase 5 and 4 increments give 10 MB first and
    ''' 25 MB last. Returns False and leaves the labels unchanged if any conversion fails.
    ''' </summary>
    Private Function CalculateBatchFileSize() As Boolean
        Try
            Dim lngBlockSize As Long
            lngBlockSize = CLng(txtBatchBlockSize.Text)

            Dim lngNumblocks As Long
            Dim lngInitialSize As Long
            Dim lngIncreaseSize As Long
            Dim lngCreateIncrements As Long
            lngNumblocks = CLng(numBatchInitialBlocks.Value)
            lngIncreaseSize = CLng(Me.numBatchIncrease.Value)
            lngCreateIncrements = CLng(Me.numBatchIncrements.Value)
            For intCount As Integer = 0 To cboBatchSizeMagnitude.SelectedIndex
                lngBlockSize = lngBlockSize * 1024
            Next
            lngInitialSize = lngBlockSize * lngNumblocks

            Dim lngLastFileSize As Long
            lngLastFileSize = (lngIncreaseSize * (lngCreateIncrements - 1) + lngNumblocks) * lngBlockSize
            Me.lblBatchInitialSize.Text = "(Initial file size will be " + GetSize(lngInitialSize) + ")"
            Me.lblBatchLastFileSize.Text = "(Last file size will be " + GetSize(lngLastFileSize) + ")"
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs the create benchmark once per increment, strictly one round after another. Each round
    ''' builds a fresh DiskBenchmarks on the same path with the remove flag True, starts it on a
    ''' background thread, polls it every 200 ms until it is Stopped, and logs the size with
    ''' ShortResult. With 1 MB blocks, 10 initial blocks, increase 5 and 4 increments, the rounds
    ''' create 10, 15, 20 and 25 MB.
    ''' </summary>
    Private Sub cmdBatchBench_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBatchBench.Click
        Dim bolAllDone As Boolean = False
        Try
            Cursor = Cursors.WaitCursor

            tabBatch.Enabled = False

            Call AddText("Starting Batch Create File Bench..." + ControlChars.CrLf)

            'Verify that the destination have been entered
            If (Trim(txtBatchFileName.Text) = "") Then
                txtBatchFileName.Focus()
                MsgBox("Please specify a destination!")
                Exit Sub
            End If

            '-- Calculate bock size
            Dim lngBlockSize As Long
            lngBlockSize = CLng(txtBatchBlockSize.Text)

            Dim lngNumblocks As Integer
            Dim lngFilesize As Long
            Dim lngIncreaseSize As Long
            Dim lngCreateIncrements As Long
            lngNumblocks = CInt(numBatchInitialBlocks.Value)
            lngIncreaseSize = CLng(Me.numBatchIncrease.Value)
            lngCreateIncrements = CLng(Me.numBatchIncrements.Value)
            For intCount As Integer = 0 To cboBatchSizeMagnitude.SelectedIndex
                lngBlockSize = lngBlockSize * 1024
            Next

            ' Counts from 0 to increments − 1, so zero increments runs no round. Round k writes
            ' block bytes × (k × increase + initial blocks), the same formula the labels show.
            For lngCount As Long = 0 To lngCreateIncrements - 1
                lngFilesize = lngBlockSize * (lngCount * lngIncreaseSize + lngNumblocks)

                Dim DiskBenchmark As DiskBenchmarks = New DiskBenchmarks()
                ' The block count passed is the initial count on every round; only the byte size
                ' grows.
                DiskBenchmark.SetCreateFileBenchParams(txtBatchFileName.Text, True, lngFilesize, lngNumblocks)
                Dim CreateFileThread As Threading.Thread
                CreateFileThread = New Threading.Thread(AddressOf DiskBenchmark.CreateFileBench)
                CreateFileThread.Name = "BatchCreateFileBench"
                CreateFileThread.IsBackground = True
                CreateFileThread.Start()

                '-- Run benchmark
                bolAllDone = False
                While bolAllDone = False
                    UpdateStatusBar(DiskBenchmark.State)
                    bolAllDone = (CreateFileThread.ThreadState = System.Threading.ThreadState.Stopped)
                    System.Threading.Thread.Sleep(200)
                End While

                '-- Show result
                Call AddText(GetSize(lngFilesize) + "; " + DiskBenchmark.ShortResult)

                '-- Cleanup
                DiskBenchmark = Nothing
                ' References are dropped and a full collection runs, followed by waiting for
                ' pending finalizers, so the previous benchmark's finalizers have run before the
                ' next round starts.
                CreateFileThread = Nothing
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
            Next

        Catch ex As Exception
            MsgBox(Me.GetType().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            Call UpdateStatusBar("")
            Call AddText("" + ControlChars.CrLf + "Create Batch File Bench ended" + ControlChars.CrLf)
            System.GC.Collect()
            tabBatch.Enabled = True
            Cursor = Cursors.Default
        End Try
    End Sub
#End Region


#Region "Shared helper-methods"
    ''' <summary>
    ''' Formats a byte count using floating-point division: below 1048576 bytes in KB, below
    ''' 1073741824 in MB, otherwise in GB. Examples: 1536 gives 1.5 KB, 41943040 gives 40 MB, and
    ''' 512 gives 0.5 KB. CStr formats the number using the current culture.
    ''' </summary>
    Private Function GetSize(ByVal p_lngSize As Long) As String
        Try
            If (p_lngSize < 1048576) Then
                Return (CStr(p_lngSize / 1024) + " KB")
            ElseIf (p_lngSize < 1073741824) Then
                Return (CStr(p_lngSize / (1024 * 1024)) + " MB")
            Else 'Gigabyte sized file
                ' 1024 * 1024 * 1024 equals 1073741824, which still fits in an Integer, so this
                ' divisor does not overflow.
                Return (CStr(p_lngSize / (1024 * 1024 * 1024)) + " GB")
            End If
        Catch ex As Exception
            ' Falls back to the raw byte count if formatting throws.
            Return (p_lngSize.ToString)
        End Try
    End Function
#End Region

End Class

End Namespace
