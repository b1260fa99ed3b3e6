' Runs timed disk benchmarks (single file copy, directory tree copy, file creation and file read)
' and reports each throughput in MB/s. The two copy benchmarks take their arguments directly and
' report through the LogText and LogStatus events. The create and read benchmarks take no
' arguments, so their matching Set...Params method must run first to fill the shared fields they
' read. Those two publish progress through State and their outcome through Result and ShortResult,
' calling DoEvents so a caller on the same thread can see State change. Errors are caught and
' shown in a message box instead of being thrown to the caller.
Namespace DiskBench
Public Class DiskBenchmarks

#Region " Public Events "

    ' Update status bar text
    Friend Event LogStatus(ByVal p_strText As String)

    ' Add new status text
    Friend Event LogText(ByVal p_strText As String)

#End Region

#Region " Private Methods "

    ' Add new status text
    Private Sub AddText(ByVal p_strText As String)
        ' Exceptions from an event handler are swallowed so a failing listener cannot abort the
        ' benchmark that is logging.
        Try
            ' Send info
            RaiseEvent LogText(p_strText)

        Catch
        End Try
    End Sub

    ' Update status bar text
    Private Sub UpdateStatusBar(ByVal p_strText As String)
        ' Same guard as AddText, applied to the status bar event.
        Try
            ' Send info
            RaiseEvent LogStatus(p_strText)

        Catch
        End Try
    End Sub

#End Region

#Region " Public Properties "

    ' Current state of the running benchmark
    Friend ReadOnly Property State() As String
        Get
            ' Empty after a Set...Params call, a progress label during a run, and "Finished" once
            ' the run ends, whether or not it succeeded.
            Return m_strState
        End Get
    End Property

    ' Full result of the last benchmark
    Friend ReadOnly Property Result() As String
        Get
            ' Multi-line report built by CreateFileBench or ReadFileBench; it stays empty if the
            ' run failed before the report was built.
            Return m_strResult
        End Get
    End Property

    ' One line result of the last benchmark
    Friend ReadOnly Property ShortResult() As String
        Get
            ' Destination, size, time and rate on one line, separated by semicolons.
            Return m_strShortResult
        End Get
    End Property

#End Region

#Region " File Copy Benchmark "

    ''' <summary>
    ''' Times only the FileCopy call; the source size is read beforehand, and the copy can be
    ''' deleted afterwards so it does not remain on disk.
    ''' </summary>
    Friend Sub FileCopyBench(ByVal p_strSource As String, _
            ByVal p_strDestination As String, _
            ByVal p_blnKillDest As Boolean)

        Dim lngSourceSize As Long
        Dim lngTime As Long
        Dim TimeIt As New TimeIt
        Dim FileUtils As New FileUtilities

        Try

            ' Check argumens
            If Trim(p_strSource) = "" Then
                MsgBox("Please specify a source file!")
                ' Exit Sub inside the Try still runs the Finally block, so the status bar is
                ' cleared on these early returns too.
                Exit Sub
            End If
            If Trim(p_strDestination) = "" Then
                MsgBox("Please specify a destination!")
                Exit Sub
            End If
            ' Only the trimmed text is compared, so two different spellings of the same path pass
            ' this check.
            If Trim(p_strSource) = Trim(p_strDestination) Then
                MsgBox("Please specify different files!")
                Exit Sub
            End If


            lngSourceSize = FileUtils.GetFileSize(p_strSource)

            ' Update status
            UpdateStatusBar("Copy " & p_strSource & "...")

            ' Do the test
            TimeIt.StartTiming()
            FileCopy(p_strSource, p_strDestination)
            lngTime = TimeIt.EndTiming()

            If p_blnKillDest Then
                Kill(p_strDestination)
            End If

            ' Add result
            AddText("Copy " & p_strSource & " to " & p_strDestination)
            AddText("  Size: " & CStr(lngSourceSize))
            AddText("  Time: " & CStr(lngTime) & " ms")
            ' Dividing bytes by milliseconds times 1048.576 gives MB/s; for example, 10,485,760
            ' bytes in 2000 ms gives 10,485,760 / 2,097,152 = 5.000.
            AddText("  Transfer Rate: " & Format(lngSourceSize / (lngTime * 1.024 * 1024), "0.000") & " MB/s")
            AddText(" ")

        Catch
            ' Err.Number and Err.Description describe the caught exception; the method name comes
            ' from reflection.
            MsgBox(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        Finally
            UpdateStatusBar("")
        End Try

    End Sub

#End Region

#Region " Directory Copy Benchmark "

    ''' <summary>
    ''' Copies a directory tree through FileTree and sums the file count and bytes from its
    ''' FileCopied events, then reports them with the elapsed time.
    ''' </summary>
    Friend Sub DirCopyBench(ByVal p_strSource As String, _
            ByVal p_strDestination As String, _
            ByVal p_blnKillDest As Boolean)

        Dim lngTime As Long
        Dim DirCopy As FileTree
        Dim TimeIt As New TimeIt

        Try

            ' Check argumens
            If Trim(p_strSource) = "" Then
                MsgBox("Please specify a source dir!")
                Exit Sub
            End If
            If Trim(p_strDestination) = "" Then
                MsgBox("Please specify a destination!")
                Exit Sub
            End If


            ' Set up dir copy class
            DirCopy = New FileTree(p_strSource, p_strDestination, False)
            ' The counters are instance fields, reset here so totals from an earlier run are not
            ' added in.
            m_lngCopyDirSize = 0
            m_intFilesCopied = 0
            AddHandler DirCopy.FileCopied, AddressOf FileCopied

            ' Update status
            UpdateStatusBar("Copy " & p_strSource & "...")

            ' Do the test
            TimeIt.StartTiming()
            DirCopy.CopyTree()
            lngTime = TimeIt.EndTiming()

            ' Stop counter
            RemoveHandler DirCopy.FileCopied, AddressOf FileCopied

            ' Add result
            AddText("Copy " & p_strSource & " to " & p_strDestination)
            AddText("  Files copied: " & CStr(m_intFilesCopied))
            AddText("  Total size: " & CStr(m_lngCopyDirSize))
            AddText("  Time: " & CStr(lngTime) & " ms")
            ' The rate uses the bytes summed from FileCopied events, not a size read from disk.
            AddText("  Transfer Rate: " & Format(m_lngCopyDirSize / (lngTime * 1.024 * 1024), "0.000") & " MB/s")
            AddText(" ")

        Catch
            MsgBox(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & ": " & CStr(Err.Number) & ": " & Err.Description)

        Finally
            UpdateStatusBar("")
        End Try

    End Sub

    ' Keep track of the files copied
    Dim m_intFilesCopied As Integer
    Dim m_lngCopyDirSize As Long
    ''' <summary>
    ''' Handler for FileCopied that counts one file and adds its reported byte size to the running
    ''' total.
    ''' </summary>
    Private Sub FileCopied(ByVal p_lngSize As Long)
        Try
            ' Add 1 to files copied count
            m_intFilesCopied += 1
            ' And add the size to the total
            m_lngCopyDirSize += p_lngSize
        Catch ex As Exception
            AddText(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & ": " & CStr(Err.Number) & ": " & Err.Description)
        End Try
    End Sub

#End Region

#Region " Create File Benchmark "

    ''' <summary>
    ''' Fields shared by the create and read benchmarks; the Set...Params methods fill them, and
    ''' both benchmarks reuse m_strDestination and m_intBlocks.
    ''' </summary>
    Dim m_strState As String
    Dim m_strResult As String
    Dim m_strShortResult As String
    Dim m_strDestination As String
    Dim m_blnKillDest As Boolean
    Dim m_lngFilesize As Long
    Dim m_intBlocks As Integer

    ''' <summary>
    ''' Stores the inputs for CreateFileBench and clears the previous outcome; it must run before
    ''' that call, which takes no arguments.
    ''' </summary>
    Friend Sub SetCreateFileBenchParams( _
            ByVal p_strDestination As String, _
            ByVal p_blnKillDest As Boolean, _
            ByVal p_lngFilesize As Long, _
            ByVal p_intBlocks As Integer)

        m_strDestination = p_strDestination
        m_blnKillDest = p_blnKillDest
        m_lngFilesize = p_lngFilesize
        m_intBlocks = p_intBlocks

        m_strState = ""
        m_strResult = ""
        m_strShortResult = ""

    End Sub

    ''' <summary>
    ''' Builds one block of text, then writes it m_intBlocks times to the destination and times only
    ''' the writes, storing the report in Result and ShortResult.
    ''' </summary>
    Friend Sub CreateFileBench()

        Dim i As Integer
        Dim lngTime As Long
        Dim strString As String
        Dim TimeIt As New TimeIt
        Dim sw As IO.StreamWriter

        Try

            m_strState = ""
            m_strResult = ""
            m_strShortResult = ""

            m_strState = "Preparing"
            System.Windows.Forms.Application.DoEvents()
            ' Block length is the integer quotient, so the bytes written are m_intBlocks times
            ' that; for example, 1000 bytes over 3 blocks gives a 333-character block and 999
            ' bytes on disk, while the report still says 1000.
            strString = GenerateString(m_lngFilesize \ m_intBlocks)

            m_strState = "Writing " & m_strDestination
            System.Windows.Forms.Application.DoEvents()
            ' One byte a character, so the padding "Å" keeps the file at the size reported.
            sw = New System.IO.StreamWriter(m_strDestination, False, System.Text.Encoding.GetEncoding(28591))

            ' String generation and opening the file happen before the timer starts, so only the
            ' Write calls are measured.
            TimeIt.StartTiming()
            For i = 1 To m_intBlocks
                sw.Write(strString)
            Next i
            ' The timer stops before Close, so any data still buffered in the writer is flushed
            ' outside the measured time.
            lngTime = TimeIt.EndTiming()
            sw.Close()

            If m_blnKillDest Then
                Kill(m_strDestination)
            End If

            ' Add result
            m_strResult = "Created file: " & m_strDestination & vbCrLf & _
                "  Size: " & CStr(m_lngFilesize) & " bytes" & vbCrLf & _
                "  Time: " & CStr(lngTime) & " ms" & vbCrLf & _
                "  Transfer Rate: " & Format(m_lngFilesize / (lngTime * 1.024 * 1024), "0.000") & " MB/s" & vbCrLf
            m_strShortResult = m_strDestination & "; " & CStr(m_lngFilesize) & " bytes; " & _
                CStr(lngTime) & " ms; " & Format(m_lngFilesize / (lngTime * 1.024 * 1024), "0.000") & " MB/s"

        Catch
            ' An m_intBlocks of zero raises a divide-by-zero in the block-size calculation and
            ' ends up here while sw is still Nothing.
            MsgBox(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & ": " & CStr(Err.Number) & ": " & Err.Description)

        Finally
            strString = ""
            ' Releases the file when a write failed; after a successful run it is already closed.
            Try
                ' If the writer was never created, this Close throws, and the empty Catch absorbs
                ' it.
                sw.Close()
            Catch
            End Try
            ' This runs on both success and failure, so a caller polling State always sees the run
            ' end.
            m_strState = "Finished"
        End Try

    End Sub

#End Region

#Region " Read File Benchmark "

    ''' <summary>
    ''' Stores the file to read and the buffer size in mebibytes for ReadFileBench, and clears the
    ''' previous outcome.
    ''' </summary>
    Friend Sub SetReadFileBenchParams( _
            ByVal p_strDestination As String, _
            ByVal p_intBlocks As Integer)

        m_strDestination = p_strDestination
        m_intBlocks = p_intBlocks

        m_strState = ""
        m_strResult = ""
        m_strShortResult = ""

    End Sub

    ''' <summary>
    ''' Opens the file exclusively, reads it to the end in buffer-sized chunks, times the reads and
    ''' reports the size from FileUtils.
    ''' </summary>
    Friend Sub ReadFileBench()

        Dim ReadBuffer() As Byte
        Dim fsIn As System.IO.FileStream
        Dim FileUtils As New FileUtilities
        Dim intNumberOfBytesRead As Integer
        Dim lngFilesize As Long
        Dim intReadBufSize As Integer
        Dim lngTime As Long
        Dim TimeIt As New TimeIt

        ' For example, 4 blocks gives 4 * 1024 * 1024 = 4,194,304 bytes per Read. The product is
        ' an Integer, so 2048 or more overflows, and because this runs before the Try, that
        ' exception reaches the caller.
        intReadBufSize = m_intBlocks * 1024 * 1024
        ReDim ReadBuffer(intReadBufSize)

        Try
            m_strState = ""
            m_strResult = ""
            m_strShortResult = ""

            m_strState = "Reading " & m_strDestination
            AddText(m_strState)
            System.Windows.Forms.Application.DoEvents()
            ' FileShare.None keeps other processes from opening the file while it is being read.
            fsIn = New System.IO.FileStream(m_strDestination, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
            lngFilesize = FileUtils.GetFileSize(m_strDestination)

            ' Runs garbage collection before the timer starts so a collection is less likely to
            ' fall inside the measured reads.
            GC.Collect()

            TimeIt.StartTiming()
            ' Reads until Read returns 0 at end of file; the data is discarded, and only the
            ' elapsed time counts.
            Do
                intNumberOfBytesRead = fsIn.Read(ReadBuffer, 0, intReadBufSize)
            Loop Until intNumberOfBytesRead = 0

            lngTime = TimeIt.EndTiming()
            fsIn.Close()

            ' Add result
            m_strResult = "Read file: " & m_strDestination & vbCrLf & _
                "  Size: " & CStr(lngFilesize) & " bytes" & vbCrLf & _
                "  Time: " & CStr(lngTime) & " ms" & vbCrLf & _
                "  Transfer Rate: " & Format(lngFilesize / (lngTime * 1.024 * 1024), "0.000") & " MB/s" & vbCrLf

            ' Unlike CreateFileBench, this benchmark also sends its report through LogText.
            AddText(m_strResult)

            m_strShortResult = m_strDestination & "; " & CStr(lngFilesize) & " bytes; " & _
                CStr(lngTime) & " ms; " & _
                Format(lngFilesize / (lngTime * 1.024 * 1024), "0.000") & " MB/s"

        Catch
            MsgBox(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & ": " & CStr(Err.Number) & ": " & Err.Description)

        Finally
            m_strState = "Finished"
        End Try

    End Sub

#End Region

#Region " Generate string "

    '/// <summary>Generates a string of size p_lngStringsize</summary>
    Public Function GenerateString(ByVal p_lngStringSize As Long) As String

        Dim i As Long
        Dim sb As Text.StringBuilder
        Dim lngStrlen As Long

        ' Length of the fixed sentence repeated below; it must match the literal appended in the
        ' loop for the copy count to be right.
        lngStrlen = Len("ElraVan Diskbench File 123456789, " & _
            "visit us at http://www.elravan.com. Download DiskBench today! Why are you reading this file?")

        Try

            ' Setup stringbuilder
            ' this really boosts performance for large strings
            sb = New System.Text.StringBuilder

            ' Appends as many whole copies as fit; for example, a request of 2.5 times the
            ' sentence length gives two copies.
            For i = 1 To p_lngStringSize \ lngStrlen
                sb.Append("ElraVan Diskbench File 123456789, " & _
                    "visit us at http://www.elravan.com. Download DiskBench today! Why are you reading this file?")
            Next

            ' Pads the rest one character at a time so that Length equals the request exactly; a
            ' request of 0 or less yields an empty string.
            While sb.Length < p_lngStringSize
                sb.Append("Å")
            End While

            GenerateString = sb.ToString

        Catch
            MsgBox(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & ": " & CStr(Err.Number) & ": " & Err.Description)
            ' Returns whatever was built before the error.
            GenerateString = sb.ToString
        End Try

    End Function

#End Region

End Class
End Namespace
