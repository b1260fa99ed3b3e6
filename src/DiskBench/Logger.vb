' Buffers log lines in memory and appends them to a text file from a background thread, and
' reports its own failures and backlog warnings to the Windows event log. Each constructor stores
' the directory, name and extension, then Init adds a trailing backslash to the directory, creates
' it and starts LogWriter. LogWriter sleeps and then calls FlushLogData, over and over, until
' Dispose sets the stop flag and runs a final flush itself. AddEntry adds formatted lines to the
' shared collection under m_objLock. FlushLogData takes the same lock, writes the pending lines
' and then swaps in an empty collection.
Namespace DiskBench
Class Logger
  Implements IDisposable
  ''' <summary>
  ''' 10000 ms, so an entry can wait about ten seconds before it reaches the file unless Dispose
  ''' flushes sooner.
  ''' </summary>
  Private Const cMillisecondsBetweenFlushes As Integer = 10000
  ''' <summary>
  ''' Each flush that still finds an entry unwritten adds one retry before trying it. Once Retries
  ''' exceeds 3, on the fourth attempt, the entry is marked logged and reported to the event log
  ''' instead of being written.
  ''' </summary>
  Private Const cRetriesPerEntry As Integer = 3
  ''' <summary>
  ''' With a backlog of 5000 or more, AddEntry warns at counts 5000, 6000, 7000 and so on, and
  ''' FlushLogData reports how many it wrote.
  ''' </summary>
  Private Const cWarningNumberItems As Integer = 5000
  Private Const cWarningNumberItemsIncrement As Integer = 1000
  Private Const cISODateTimeFormat As String = "yyyy-MM-dd HH:mm:ss"
  ''' <summary>
  ''' Date suffix for the file name, giving names like "name yyyy-MM-dd.ext" when
  ''' m_blnAddDateToFileName is set.
  ''' </summary>
  Private Const cISODateFormat As String = "yyyy-MM-dd"
  ''' <summary>
  ''' Pending entries in a 1-based VB Collection, read and written only while m_objLock is held.
  ''' </summary>
  Private m_colLoggEntry As New Collection
  ' FlushLogData replaces m_colLoggEntry, so AddEntry and FlushLogData lock on this object instead.
  Private ReadOnly m_objLock As New Object
  Private m_strLogDir As String
  Private m_strLogName As String
  Private m_blnAddDateToFileName As Boolean
  Private m_blnAddTimeStamp As Boolean
  Private m_blnAddSeparatorLine As Boolean = False
  Private m_strLogExt As String
  ''' <summary>
  ''' Date when m_strPath was last built. FlushLogData compares it with today to rebuild the path
  ''' once the date changes.
  ''' </summary>
  Private m_dtLastLogDate As DateTime
  ''' <summary>
  ''' Full file path, empty until the first flush that has entries to write.
  ''' </summary>
  Private m_strPath As String
  Private m_strLastErrorDescription As String
  Private m_intLastErrorNumber As Integer
  Private m_TH As System.Threading.Thread
  ''' <summary>
  ''' Set by Dispose. LogWriter reads it only after waking, so the thread can run for up to one more
  ''' sleep interval.
  ''' </summary>
  Private m_blnStopLogging As Boolean = False

  ''' <summary>
  ''' The extension is passed without a dot, because FlushLogData inserts the "." itself. Any error
  ''' is sent to the event log rather than thrown.
  ''' </summary>
  Public Sub New(p_strLogDir As String, p_strLogName As String, p_strLogExt As String, p_blnAddDateToFileName As Boolean, p_blnAddTimeStamp As Boolean, p_blnAddSeparatorLine As Boolean)
    Try
      m_strLogDir = p_strLogDir
      m_strLogName = p_strLogName
      m_strLogExt = p_strLogExt
      m_blnAddDateToFileName = p_blnAddDateToFileName
      m_blnAddTimeStamp = p_blnAddTimeStamp
      m_blnAddSeparatorLine = p_blnAddSeparatorLine
      Call Init()
    Catch
      Call WriteToEventLog(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & ": " & Err.Number.ToString & ": " & Err.Description)
    End Try
  End Sub

  Public Sub New(p_strLogPath As String, p_blnAddTimeStamp As Boolean, p_blnAddSeparatorLine As Boolean)
    Call Me.New(p_strLogPath, False, p_blnAddTimeStamp, p_blnAddSeparatorLine)
  End Sub

  ''' <summary>
  ''' Splits a full path so the date suffix can later go between the name and the extension.
  ''' </summary>
  Public Sub New(p_strLogPath As String, p_blnAddDateToFileName As Boolean, p_blnAddTimeStamp As Boolean, p_blnAddSeparatorLine As Boolean)
    Dim objStringUtilities As New StringUtilities
    Try
      m_strLogDir = objStringUtilities.ExtractPath(p_strLogPath)
      m_strLogName = objStringUtilities.ExtractFilename(p_strLogPath)
      m_strLogExt = objStringUtilities.ExtractExtension(Me.m_strLogName)
      ' Strips the ".ext" ending from the name so the extension is not doubled when FlushLogData
      ' adds it back.
      If m_strLogExt <> "" Then
        m_strLogName = objStringUtilities.RTrimText(m_strLogName, "." & m_strLogExt, False)
      End If
      m_blnAddDateToFileName = p_blnAddDateToFileName
      m_blnAddTimeStamp = p_blnAddTimeStamp
      m_blnAddSeparatorLine = p_blnAddSeparatorLine
      Call Init()
    Catch ex As Exception
      Call WriteToEventLog(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & ": " & Err.Number.ToString & ": " & Err.Description)
    End Try
  End Sub

  Private Sub Init()
    Try
      ' FlushLogData joins the directory and the name directly, so the directory must end in a
      ' backslash.
      If Not m_strLogDir.EndsWith("\") Then
        m_strLogDir = m_strLogDir & "\"
      End If
      Call Me.CreatePath(m_strLogDir)
      ' The writer thread starts only after the directory has been created.
      Call Me.CreateLogThread()
    Catch ex As Exception
      Call WriteToEventLog(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & ": " & Err.Number.ToString & ": " & Err.Description)
    End Try
  End Sub

  Private Function CreateLogThread() As Boolean
    Try
      Me.m_blnStopLogging = False
      Me.m_TH = New Threading.Thread(AddressOf Me.LogWriter)
      ' A background thread does not keep the process alive, so entries still pending at exit are
      ' lost unless Dispose runs.
      Me.m_TH.IsBackground = True
      Me.m_TH.Name = "Logger.LogWriter"
      Me.m_TH.Start()
      Return True
    Catch
      Call WriteToEventLog(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & ": " & Err.Number.ToString & ": " & Err.Description)
      Return False
    End Try
  End Function

  Public Sub Dispose() Implements IDisposable.Dispose
    Try
      ' The stop flag is set first, then the final flush runs on the caller's thread. m_objLock
      ' keeps it from overlapping a LogWriter flush.
      Me.m_blnStopLogging = True
      Call Me.FlushLogData()
      GC.SuppressFinalize(Me)
    Catch ex As Exception
      'Never mind
    End Try
  End Sub
  ''' <summary>
  ''' Formats the line on the caller's thread, so the timestamp records when the entry was added,
  ''' not when it was written. Returns False only if a step inside the Try throws, and records that
  ''' error through SetLastError.
  ''' </summary>
  Public Function AddEntry(p_strText As String) As Boolean
    Dim objNewLoggEntry As LogEntry
    Dim strBuffer As System.Text.StringBuilder
    Dim strLoggEntry As String
    Try
      Call Me.ClearLastError()
      strBuffer = New System.Text.StringBuilder
      If Me.m_blnAddSeparatorLine Then
        ' The separator is its own CRLF-terminated line inside the same entry, so it always lands
        ' directly above its text.
        strBuffer.Append("-----------------------------------------------" & Chr(13) & Chr(10))
      End If
      If Me.m_blnAddTimeStamp Then
        strBuffer.Append(FormatDateTime(Now(), DateFormat.ShortDate) & " " & FormatDateTime(Now(), DateFormat.LongTime) & ": ")
      End If
      strBuffer.Append(p_strText)
      strLoggEntry = strBuffer.ToString
      objNewLoggEntry = New LogEntry(strLoggEntry)
      SyncLock m_objLock
        Me.m_colLoggEntry.Add(objNewLoggEntry)
        ' For example, the 5000th entry warns, entries 5001 to 5999 do not, and the 6000th warns
        ' again.
        If Me.m_colLoggEntry.Count >= Logger.cWarningNumberItems Then
          If Me.m_colLoggEntry.Count Mod cWarningNumberItemsIncrement = 0 Then
            Call WriteToEventLog(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & ": Warning! '" & m_colLoggEntry.Count & "' entrys to be written to '" & m_strPath & "'!", Diagnostics.EventLogEntryType.Warning)
          End If
        End If
      End SyncLock
      Return True
    Catch ex As Exception
      Call WriteToEventLog(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & ": " & Err.Number.ToString & ": " & Err.Description & ": " & p_strText)
      SetLastError(System.Reflection.MethodBase.GetCurrentMethod.Name, Err)
      Return False
    End Try
  End Function

  Public Sub AddEntrySub(p_strText As String)
    Call Me.AddEntry(p_strText)
  End Sub

  ''' <summary>
  ''' Keeps each line's written flag and attempt count, both of which survive a failed flush.
  ''' </summary>
  Private Class LogEntry
    Private m_strEntryText As String = ""
    Private m_blnLogged As Boolean = False
    Private m_intRetries As Integer = 0

    Public Sub New(p_strEntryText As String)
      Me.m_strEntryText = p_strEntryText
    End Sub

    Friend ReadOnly Property EntryText() As String
      Get
        Return Me.m_strEntryText
      End Get
    End Property

    Friend Property Logged() As Boolean
      Get
        Return Me.m_blnLogged
      End Get
      Set(value As Boolean)
        Me.m_blnLogged = value
      End Set
    End Property

    Friend ReadOnly Property Retries() As Integer
      Get
        Return Me.m_intRetries
      End Get
    End Property

    Friend Function IncrementRetries() As Boolean
      Try
        Me.m_intRetries = Me.m_intRetries + 1
        Return True
      Catch ex As Exception
        Return False
      End Try
    End Function
  End Class

  Private Sub LogWriter()
    Try
      ' Sleeps before flushing, so the first write happens about ten seconds after start. A
      ' failing flush is swallowed, so the loop keeps running.
      While Not Me.m_blnStopLogging
        Try
          System.Threading.Thread.Sleep(cMillisecondsBetweenFlushes)
          Call Me.FlushLogData()
        Catch ex As Exception

        End Try
      End While
    Catch ex As Exception
      'Never mind
    End Try
  End Sub

  Private Function FlushLogData() As Boolean
    Dim objLogEntry As LogEntry
    Dim intIndex As Integer
    Dim objLogFileStream As System.IO.StreamWriter

    Try
      ' The whole file write happens under the lock, so AddEntry callers block until it finishes.
      SyncLock m_objLock
        If Me.m_colLoggEntry.Count <> 0 Then
          ' The path is rebuilt on the first flush and whenever the date has changed since the
          ' last rebuild, so a dated file name moves to a new file each day.
          If Me.m_dtLastLogDate <> Now.Date Or Me.m_strPath = "" Then
            Me.m_strPath = Me.m_strLogDir & Me.m_strLogName
            If Me.m_blnAddDateToFileName Then
              Me.m_strPath = Me.m_strPath & " " & Format(Now(), cISODateFormat)
            End If
            Me.m_strPath = Me.m_strPath & "." & Me.m_strLogExt
            Me.m_dtLastLogDate = Now.Date
          End If
          objLogFileStream = System.IO.File.AppendText(Me.m_strPath)
          ' Each line reaches the file before its entry is marked logged, so a failed write is retried.
          objLogFileStream.AutoFlush = True
          For intIndex = 1 To m_colLoggEntry.Count
            objLogEntry = m_colLoggEntry.Item(intIndex)
            If Not objLogEntry.Logged Then
              objLogEntry.IncrementRetries()
              ' Trace: an entry's first flush sets Retries to 1 and writes it. If writes keep
              ' throwing, the collection is kept, and the fourth flush reaches 4 and abandons the
              ' entry.
              If objLogEntry.Retries > Logger.cRetriesPerEntry Then
                objLogEntry.Logged = True
                Call WriteToEventLog(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & ": Unable to write '" & objLogEntry.EntryText & "' to '" & Me.m_strPath & "'!")
              Else
                objLogFileStream.WriteLine(objLogEntry.EntryText)
                objLogEntry.Logged = True
              End If
            End If
          Next
          objLogFileStream.Flush()
          If Me.m_colLoggEntry.Count >= Logger.cWarningNumberItems Then
            Call WriteToEventLog(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & ": '" & m_colLoggEntry.Count & "' entrys written to '" & m_strPath & "'!", Diagnostics.EventLogEntryType.Information)
          End If
          ' The collection is replaced only after every entry has been handled. If an exception
          ' skips this line, the old collection stays, and entries already marked Logged are not
          ' written twice.
          Me.m_colLoggEntry = New Collection
        End If
      End SyncLock
    Catch ex As Exception
      Call WriteToEventLog(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & ": " & Err.Number.ToString & ": " & Err.Description)
    Finally
      Try
        ' The stream is still Nothing when AppendText failed or there was nothing to write.
        If Not objLogFileStream Is Nothing Then
          objLogFileStream.Close()
        End If
      Catch
        'Never mind
      End Try
    End Try
  End Function

  Protected Function ClearLastError() As Boolean
    Try
      Me.m_strLastErrorDescription = ""
      Me.m_intLastErrorNumber = 0
      Return True
    Catch
      Return False
    End Try
  End Function

  Protected Function SetLastError(p_strMethod As String, p_intErrorNumber As Integer, p_strErrorMessage As String, Optional p_strInformation As String = "") As Boolean
    Try
      Me.m_strLastErrorDescription = p_strErrorMessage
      Me.m_intLastErrorNumber = p_intErrorNumber
      Return True
    Catch
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Copies the number and description from the VB Err object so callers can read the last failure.
  ''' </summary>
  Protected Function SetLastError(p_strMethod As String, ByRef p_Err As ErrObject, Optional p_strInformation As String = "") As Boolean
    Try
      Me.m_strLastErrorDescription = p_Err.Description
      Me.m_intLastErrorNumber = p_Err.Number
      Return True
    Catch
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Recurses on the parent before creating the directory, so missing parent folders are created
  ''' first, outermost first. Empty input or a bare drive such as "C:" returns False and ends the
  ''' recursion.
  ''' </summary>
  Private Function CreatePath(strPath As String) As Boolean
    Dim objFileSystemObj As System.IO.DirectoryInfo
    Try
      If strPath = "" Then
        Return False
      End If
      If Len(strPath) = 2 And Right(strPath, 1) = ":" Then
        Return False
      End If
      strPath = Me.RemovePathEnding(strPath)
      objFileSystemObj = New System.IO.DirectoryInfo(strPath)
      If Not objFileSystemObj.Exists Then
        Call Me.CreatePath(ExtractPath(strPath))
        objFileSystemObj.Create()
      End If
      Return True
    Catch
      Me.SetLastError(System.Reflection.MethodBase.GetCurrentMethod.Name, Err)
      Return False
    End Try
  End Function

  Private Function RemovePathEnding(strPath As String) As String
    If strPath <> "" Then
      ' TrimEnd removes every trailing backslash, not just one.
      Return strPath.TrimEnd("\")
    Else
      Return strPath
    End If
  End Function

  Private Function ExtractPath(strPath As String) As String
    Dim intPos As Integer
    ' The backslash is kept, for example "C:\A\B" gives "C:\A\". Input without a backslash gives
    ' "".
    intPos = InStrRev(strPath, "\")
    If intPos > 0 Then
      Return Left(strPath, intPos)
    Else
      Return ""
    End If
  End Function

  ''' <summary>
  ''' Shared, so the constructors can use it before Init has run. Creating an event source normally
  ''' needs administrative rights. Any failure returns False, so errors while reporting an error
  ''' never propagate.
  ''' </summary>
  Friend Overloads Shared Function WriteToEventLog(p_strText As String, Optional EventLogType As System.Diagnostics.EventLogEntryType = Diagnostics.EventLogEntryType.Error) As Boolean
    Dim strMyName As String
    Try
      strMyName = "Elravan"
      If Not System.Diagnostics.EventLog.SourceExists(strMyName) Then
        System.Diagnostics.EventLog.CreateEventSource(strMyName, strMyName)
      End If
      System.Diagnostics.EventLog.WriteEntry(strMyName, p_strText, EventLogType)
      Return True
    Catch
      Return False
    End Try
  End Function
End Class
End Namespace
