' Wraps file and directory chores for the rest of the program: reading files whole or in part into
' strings, writing strings out, copying, deleting by age, comparing two files byte by byte,
' recognising archive and executable headers, and resolving Windows, system, temp and special
' folder paths through kernel32 and shell32 calls. Most public methods start by calling
' ClearLastError. When they catch an exception, they pass the Err object to SetLastError and
' return a neutral value such as False, "" or -1 instead of throwing, so callers read
' LastErrorNumber and LastErrorDescription right after a call to learn why it failed. Helpers call
' each other (the readers call GetFileSize, the signature checks call GetFirstBytesFromFile,
' DeleteOldFile calls the date getters and DeleteFile), so an inner call clears the error state
' again before the outer method finishes. Several methods show message boxes, so they expect to
' run in a desktop UI.
#Region "Option Statements"
Option Strict On
Option Explicit On
#End Region

Imports System.Text
Imports System.IO

Namespace DiskBench
''' <summary>
''' Instance state is limited to the last error, an information message and an encoding, so one
''' instance shared by several callers reports whichever call ran last.
''' </summary>
Friend Class FileUtilities
    ''' <summary>
    ''' Layout handed ByRef to SHGetSpecialFolderLocation, which writes its result into it;
    ''' GetSpecialPath then reads mkid.cb back out and passes it to SHGetPathFromIDList.
    ''' </summary>
    Private Structure ITEMIDLIST
        Dim mkid As SHITEMID
    End Structure

    Private Structure SHITEMID
        Dim cb As Integer
        Dim abID As Byte
    End Structure

    ' Windows and System directory functions...
    Private Declare Function GetWindowsDirectory Lib "kernel32"  Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    Private Declare Function GetSystemDirectory Lib "kernel32"  Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer


    ' Temporary File and Directory...
    Private Declare Function GetTempPath Lib "kernel32"  Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer

    ' Technically, all of these are unneeded because what we should use are the
    ' x64 version of the API calls (the A's are ASCII, where the 64's I'm assuming
    ' are UTF-16.  The .NET framework takes care of all of the stuff I use these
    ' API calls for.
    Private Declare Function GetShortPathName Lib "kernel32"  Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer
    Private Declare Function GetLongPathName Lib "kernel32"  Alias "GetLongPathNameA" (ByVal lpszShortPath As String, ByVal lpszLongPath As String, ByVal cchBuffer As Integer) As Integer
    Private Declare Function GetFullPathName Lib "kernel32"  Alias "GetFullPathNameA" (ByVal lpFileName As String, ByVal nBufferLength As Integer, ByVal lpBuffer As String, ByVal lpFilePart As String) As Integer

    ' Special Paths...
    Private Declare Function SHGetPathFromIDList Lib "shell32.dll"  Alias "SHGetPathFromIDListA" (ByVal pidl As Integer, ByVal pszPath As String) As Integer
    ''' <summary>
    ''' Returns zero on success, which GetSpecialPath tests against NOERROR before asking for the
    ''' path.
    ''' </summary>
    Private Declare Function SHGetSpecialFolderLocation Lib "shell32.dll" (ByVal hWndOwner As Integer, ByVal nFolder As Integer, ByRef pidl As ITEMIDLIST) As Integer

    ''' <summary>
    ''' Folder identifiers for the CSIDL argument of GetSpecialPath, written as Short literals.
    ''' </summary>
    Private Const CSIDL_DESKTOP As Short = &H0S
    Private Const CSIDL_PROGRAMS As Short = &H2S
    Private Const CSIDL_CONTROLS As Short = &H3S
    Private Const CSIDL_PRINTERS As Short = &H4S
    Private Const CSIDL_PERSONAL As Short = &H5S
    Private Const CSIDL_FAVORITES As Short = &H6S
    Private Const CSIDL_STARTUP As Short = &H7S
    Private Const CSIDL_RECENT As Short = &H8S
    Private Const CSIDL_SENDTO As Short = &H9S
    Private Const CSIDL_BITBUCKET As Short = &HAS
    Private Const CSIDL_STARTMENU As Short = &HBS
    Private Const CSIDL_DESKTOPDIRECTORY As Short = &H10S
    Private Const CSIDL_DRIVES As Short = &H11S
    Private Const CSIDL_NETWORK As Short = &H12S
    Private Const CSIDL_NETHOOD As Short = &H13S
    Private Const CSIDL_FONTS As Short = &H14S
    Private Const CSIDL_TEMPLATES As Short = &H15S

    ''' <summary>
    ''' NOERROR is the success code GetSpecialPath compares the shell call's result with.
    ''' </summary>
    Private Const NOERROR As Short = 0S
    Private Const ERROR_SUCCESS As Short = NOERROR
    Private Const SE_ERR_NOASSOC As Short = 31S

    ''' <summary>
    ''' Format for the string date getters; the time part uses periods rather than colons, so the
    ''' result has no colon characters, and being zero-padded and 24-hour it sorts in time order as
    ''' plain text.
    ''' </summary>
    Private Const cDateFormat As String = "yyyy-MM-dd HH.mm.ss"

    ''' <summary>
    ''' Filled by SetLastError and reset by ClearLastError; read through LastErrorDescription and
    ''' LastErrorNumber.
    ''' </summary>
    Private m_strLastErrorDescription As String
    Private m_intLastErrorNumber As Integer
    ''' <summary>
    ''' Set only by DeleteOldFile to say why a file was kept, and emptied by ClearLastError.
    ''' </summary>
    Private m_strInformation As String
    ''' <summary>
    ''' Used by WriteBytesToFile when blnUseLastEncoding is True; exposed through TextFileEncoding.
    ''' </summary>
    Private m_encEncoding As Encoding

    Public ReadOnly Property LastErrorDescription() As String
        Get
            LastErrorDescription = m_strLastErrorDescription
        End Get
    End Property

    Public ReadOnly Property LastErrorNumber() As Integer
        Get
            LastErrorNumber = m_intLastErrorNumber
        End Get
    End Property

    Public ReadOnly Property Information() As String
        Get
            Information = m_strInformation
        End Get
    End Property

    Public ReadOnly Property TextFileEncoding() As Encoding
        Get
            TextFileEncoding = m_encEncoding
        End Get
    End Property

    ''' <summary>
    ''' Called first by most public methods so the error properties and Information describe only
    ''' the current call; returns True unless the assignments themselves throw.
    ''' </summary>
    Private Function ClearLastError() As Boolean
        'Clear the last recorded error

        Try
            m_intLastErrorNumber = 0
            m_strLastErrorDescription = ""
            m_strInformation = ""

            ClearLastError = True
        Catch
            ClearLastError = False
        End Try
    End Function

    ''' <summary>
    ''' Overload for callers that supply their own number and text; returns False only if storing
    ''' them throws.
    ''' </summary>
    Private Function SetLastError(ByVal p_intLastErrorNumber As Integer, ByVal p_strLastErrorDescription As String) As Boolean
        'Populate the last error variables

        Try
            m_intLastErrorNumber = p_intLastErrorNumber
            m_strLastErrorDescription = p_strLastErrorDescription
            SetLastError = True
        Catch
            SetLastError = False
        End Try
    End Function

    ''' <summary>
    ''' Overload used from Catch blocks: inside a Catch, VB's Err object already carries the number
    ''' and message of the caught exception, so passing Err copies them into the last-error fields.
    ''' </summary>
    Private Function SetLastError(ByRef p_Err As ErrObject) As Boolean
        'Populate the last error variables

        Try
            m_intLastErrorNumber = p_Err.Number
            m_strLastErrorDescription = p_Err.Description
            SetLastError = True
        Catch
            SetLastError = False
        End Try
    End Function

    ''' <summary>
    ''' Asks the API to expand a short path into its long form in a 260-character buffer; the API
    ''' returns how many characters it wrote, so Left trims the padding. A zero return, as for a
    ''' path that does not exist, gives an empty string without setting the last-error fields.
    ''' </summary>
    Public Function GetLongPath(ByVal strShort As String) As String
        ' Return the long path filename from Short FileName
        Dim lngLength As Integer
        Dim strLongBuffer As String

        ClearLastError()

        strLongBuffer = Space(260)
        lngLength = GetLongPathName(strShort, strLongBuffer, Len(strLongBuffer))
        strLongBuffer = Left(strLongBuffer, lngLength)

        GetLongPath = strLongBuffer
    End Function

    ''' <summary>
    ''' Same buffer-and-trim pattern as GetLongPath, converting a long path to its short form; a
    ''' zero return likewise gives an empty string.
    ''' </summary>
    Public Function GetShortPath(ByVal strShort As String) As String
        ' Return the short path filename from long FileName
        Dim lngLength As Integer
        Dim strLongBuffer As String

        ClearLastError()

        strLongBuffer = Space(260)
        lngLength = GetShortPathName(strShort, strLongBuffer, Len(strLongBuffer))
        strLongBuffer = Left(strLongBuffer, lngLength)

        GetShortPath = strLongBuffer
    End Function

    ''' <summary>
    ''' Returns False both for a missing directory and when DirectoryInfo throws, such as on an
    ''' invalid path; only the latter fills the last-error fields.
    ''' </summary>
    Public Function CheckDirExists(ByVal strPath As String) As Boolean
        Dim objFSO As IO.DirectoryInfo

        Try
            ClearLastError()

            objFSO = New IO.DirectoryInfo(strPath)
            CheckDirExists = objFSO.Exists
        Catch
            SetLastError(Err)
            CheckDirExists = False
        End Try
    End Function

    ''' <summary>
    ''' Fills a 260-character buffer, keeps the number of characters the API reports and upper-cases
    ''' the result, so callers comparing against it should compare in upper case or
    ''' case-insensitively.
    ''' </summary>
    Public Function GetWindowsDir() As String
        Dim lLength As Integer
        Dim sBuffer As String

        ClearLastError()

        sBuffer = Space(260)
        lLength = GetWindowsDirectory(sBuffer, Len(sBuffer))

        sBuffer = UCase(Left(sBuffer, lLength))

        GetWindowsDir = sBuffer
    End Function

    ''' <summary>
    ''' Same pattern as GetWindowsDir for the system directory, also upper-cased.
    ''' </summary>
    Public Function GetWindowsSystemDir() As String
        Dim lLength As Integer
        Dim sBuffer As String

        ClearLastError()

        sBuffer = Space(260)
        lLength = GetSystemDirectory(sBuffer, Len(sBuffer))

        sBuffer = UCase(Left(sBuffer, lLength))

        GetWindowsSystemDir = sBuffer
    End Function

    ''' <summary>
    ''' Same pattern for the temp directory; GetTempPath takes the length before the buffer, the
    ''' reverse of the two calls above, and the path it returns ends with a backslash.
    ''' </summary>
    Public Function GetTempDir() As String
        Dim lLength As Integer
        Dim sBuffer As String

        ClearLastError()

        sBuffer = Space(260)
        lLength = GetTempPath(Len(sBuffer), sBuffer)

        sBuffer = UCase(Left(sBuffer, lLength))

        GetTempDir = sBuffer
    End Function

    ''' <summary>
    ''' Two-step shell lookup: SHGetSpecialFolderLocation fills pidl for the requested folder
    ''' identifier, then SHGetPathFromIDList writes the folder path into a 512-character buffer,
    ''' which is cut at the first null character. A non-zero result from the first call returns an
    ''' empty string without setting the last-error fields.
    ''' </summary>
    Public Function GetSpecialPath(ByRef CSIDL As Integer) As String
        ' It returns the long path of the specifed Special Path location
        Dim pidl As ITEMIDLIST
        Dim strPath As String
        Dim lngReturn As Integer

        ClearLastError()

        lngReturn = SHGetSpecialFolderLocation(100, CSIDL, pidl)

        If lngReturn = NOERROR Then
            strPath = Space(512)
            lngReturn = SHGetPathFromIDList(pidl.mkid.cb, strPath)
            GetSpecialPath = Left(strPath, InStr(strPath, Chr(0)) - 1)
        Else
            GetSpecialPath = ""
        End If
    End Function

    ''' <summary>
    ''' Reads the whole file as text through File.OpenText, whose reader skips a byte order mark if
    ''' one is present. On failure it records the error, tries to close the reader in a nested Try
    ''' because it may never have been opened, and returns an empty string.
    ''' </summary>
    Public Function GetFileString(ByVal strFileName As String) As String
        ' Returns a string of the file contents
        Dim sr As System.IO.StreamReader

        Try
            ClearLastError()

            sr = IO.File.OpenText(strFileName)
            GetFileString = sr.ReadToEnd
            sr.Close()
            Exit Function
        Catch ex As Exception
            SetLastError(Err)

            Try
                sr.Close()
            Catch
            End Try

            GetFileString = ""
        End Try
    End Function

    ''' <summary>
    ''' Reads the file's raw bytes and decodes them with the caller's encoding; GetString does not
    ''' strip a byte order mark, so one in the file comes back as a character at the start of the
    ''' string.
    ''' </summary>
    Public Function GetFileString(ByVal p_strFileName As String, ByVal p_Encoding As Encoding) As String
        Dim b() As Byte
        Dim fsOutStream As FileStream

        Try
            ClearLastError()

            ' ReDim takes an upper bound, so GetFileSize - 1 gives exactly one slot per byte; for
            ' a 10-byte file, b(9) means 10 slots.
            ReDim b(CInt(GetFileSize(p_strFileName)) - 1)

            fsOutStream = New FileStream(p_strFileName, FileMode.Open, FileAccess.Read)
            fsOutStream.Read(b, 0, CInt(GetFileSize(p_strFileName)))
            fsOutStream.Close()

            Return p_Encoding.GetString(b)
        Catch ex As Exception
            SetLastError(Err)

            Return ""
        Finally
            ' Runs after the Close on success too; closing an already closed FileStream does not
            ' throw, and the surrounding Try swallows anything else.
            Try
                ' Make sure this is closed in case of an error...
                If fsOutStream IsNot Nothing Then
                    fsOutStream.Close()
                End If
            Catch
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Reads the raw bytes, checks the first bytes for a byte order mark to choose UTF-8, UTF-16
    ''' little-endian or Encoding.Default, drops the mark and decodes the rest.
    ''' </summary>
    Public Function GetFileStringSmart(ByVal strFileName As String) As String
        ' Returns the contents of the file to a string and converts it to Unicode
        Dim b() As Byte
        Dim b2() As Byte
        Dim e As Encoding = Encoding.Default
        Dim fsOutStream As FileStream

        Try
            ClearLastError()

            ' The upper bound here equals the file length, so b has one slot more than the file;
            ' Read fills only the first length bytes and the extra last slot stays zero, and each
            ' branch below drops it again. For a 10-byte file, b has 11 slots with b(10) = 0. A
            ' file shorter than two bytes makes the index tests below throw, so it comes back as
            ' an empty string with the error recorded.
            ReDim b(CInt(GetFileSize(strFileName)))

            fsOutStream = New FileStream(strFileName, FileMode.Open, FileAccess.Read)
            fsOutStream.Read(b, 0, CInt(GetFileSize(strFileName)))
            fsOutStream.Close()

            ' Let's check for the presence of a Unicode BOM...
            If b(0) = 239 And b(1) = 187 And b(2) = 191 Then
                ' UTF-8
                ReDim b2(b.Length - 5)
                ' The UTF-8 mark is three bytes: in the 11-slot example b2 gets 7 slots, copied
                ' from b(3) on, which are file bytes 3 through 9 without the zero slot.
                Array.Copy(b, 3, b2, 0, b.Length - 4)
                b = b2
                e = Encoding.UTF8
            ElseIf b(0) = 255 And b(1) = 254 And b(b.Length - 1) = 0 Then
                ' Unicode... Ends with a null, so we don't record that into the string.
                ReDim b2(b.Length - 4)
                ' The UTF-16 mark is two bytes, and the test on the last slot always sees the zero
                ' padding, so the choice rests on the first two bytes. With 11 slots, b2 gets 8
                ' slots copied from b(2), file bytes 2 through 9.
                Array.Copy(b, 2, b2, 0, b.Length - 3)
                b = b2
                e = Encoding.Unicode
            Else
                ' ASCII...
                ReDim b2(b.Length - 2)
                ' No mark: copy all but the padding slot, 10 of 11 in the example, and decode with
                ' Encoding.Default.
                Array.Copy(b, 0, b2, 0, b.Length - 1)
                b = b2
                e = Encoding.Default
            End If

            GetFileStringSmart = e.GetString(b)
        Catch ex As Exception
            SetLastError(Err)

            GetFileStringSmart = ""
        Finally
            Try
                ' Make sure this is closed in case of an error...
                If fsOutStream IsNot Nothing Then
                    fsOutStream.Close()
                End If
            Catch
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Encodes with Encoding.Default, or with the TextFileEncoding value when blnUseLastEncoding is
    ''' True, and writes with FileMode.Create, which replaces any existing contents. GetBytes emits
    ''' no byte order mark, so none is written.
    ''' </summary>
    Public Function WriteBytesToFile(ByVal strFileName As String, ByVal strDataString As String, Optional ByVal blnUseLastEncoding As Boolean = False) As Boolean
        ' Writes the string to the file in the chosen encoding
        Dim b() As Byte
        Dim e As Encoding = Encoding.Default
        Dim fsOutStream As FileStream

        Try
            ClearLastError()

            If blnUseLastEncoding Then
                e = m_encEncoding
            End If

            b = e.GetBytes(strDataString)

            fsOutStream = IO.File.Open(strFileName, FileMode.Create, FileAccess.Write)
            fsOutStream.Write(b, 0, b.Length)
            fsOutStream.Close()

            WriteBytesToFile = True
        Catch
            SetLastError(Err)

            Try
                fsOutStream.Close()
            Catch
            End Try

            WriteBytesToFile = False
        End Try
    End Function

    ''' <summary>
    ''' Seeks to GetFileSize minus lngN and reads lngN bytes, decoding them with Encoding.Default;
    ''' for a 100-byte file and lngN = 16 it reads bytes 84 through 99. FileShare.Read lets other
    ''' readers keep the file open meanwhile.
    ''' </summary>
    Public Function GetLastBytesFromFile(ByVal strFileName As String, ByVal lngN As Integer) As String
        Dim fsOutStream As FileStream
        Dim intCharsRead As Integer
        Dim baBuffer() As Byte
        Dim strFileData As String
        Dim enCodec As Encoding

        ' Create buffer arrays
        ReDim baBuffer(lngN - 1)

        enCodec = Encoding.Default

        Try
            ClearLastError()

            fsOutStream = IO.File.Open(strFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            fsOutStream.Position = GetFileSize(strFileName) - lngN
            intCharsRead = fsOutStream.Read(baBuffer, 0, lngN)
            fsOutStream.Close()

            ' Convert the binary data to ASCII
            strFileData = enCodec.GetString(baBuffer)
        Catch
            SetLastError(Err)

            Try
                fsOutStream.Close()
            Catch
            End Try

            strFileData = ""
        End Try

        ' Return the value to the calling code
        Return strFileData
    End Function

    ''' <summary>
    ''' Reads up to lngN bytes from the start and decodes them with Encoding.Default. If the file is
    ''' shorter, the unread tail of the buffer stays zero, so the string ends in null characters
    ''' instead of being shorter; the signature checks below rely on this fixed length.
    ''' </summary>
    Public Function GetFirstBytesFromFile(ByVal strFileName As String, _
            ByVal lngN As Integer) As String
        Dim fsOutStream As FileStream
        Dim intCharsRead As Integer
        Dim baBuffer() As Byte
        Dim strFileData As String
        Dim enCodec As Encoding

        ' Create buffer arrays
        ReDim baBuffer(lngN - 1)

        enCodec = Encoding.Default

        Try
            ClearLastError()

            fsOutStream = IO.File.Open(strFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            intCharsRead = fsOutStream.Read(baBuffer, 0, lngN)
            fsOutStream.Close()

            ' Convert the binary data to ASCII
            strFileData = enCodec.GetString(baBuffer)
        Catch
            SetLastError(Err)

            Try
                fsOutStream.Close()
            Catch
            End Try

            strFileData = ""
        End Try

        ' Return the value to the calling code
        Return strFileData
    End Function

    ''' <summary>
    ''' Returns the length in bytes, or -1 when FileInfo throws; FileInfo.Length throws for a
    ''' missing file, so -1 covers that case too.
    ''' </summary>
    Public Function GetFileSize(ByVal strPath As String) As Long
        Dim objFSO As IO.FileInfo

        Try
            ClearLastError()

            objFSO = New IO.FileInfo(strPath)

            GetFileSize = objFSO.Length
        Catch
            SetLastError(Err)
            GetFileSize = -1
        End Try
    End Function

    ''' <summary>
    ''' Formats LastWriteTime, which is local time, with cDateFormat; returns an empty string if
    ''' FileInfo throws.
    ''' </summary>
    Public Function GetFileModDate(ByVal strPath As String) As String
        Dim objFSO As IO.FileInfo

        Try
            ClearLastError()

            objFSO = New IO.FileInfo(strPath)

            GetFileModDate = Format(objFSO.LastWriteTime, cDateFormat)
        Catch
            SetLastError(Err)
            GetFileModDate = ""
        End Try
    End Function

    ''' <summary>
    ''' Returns LastWriteTime as a Date, or the default Date value from CDate(Nothing) when FileInfo
    ''' throws.
    ''' </summary>
    Public Function GetFileModDateAsDate(ByVal strPath As String) As Date
        Dim objFSO As IO.FileInfo

        Try
            ClearLastError()

            objFSO = New IO.FileInfo(strPath)

            GetFileModDateAsDate = objFSO.LastWriteTime
        Catch
            SetLastError(Err)
            GetFileModDateAsDate = CDate(Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Same as GetFileModDate for LastAccessTime, but the failure value is Nothing rather than an
    ''' empty string.
    ''' </summary>
    Public Function GetFileAccessedDate(ByVal strPath As String) As String
        Dim objFSO As IO.FileInfo

        Try
            ClearLastError()

            objFSO = New IO.FileInfo(strPath)

            GetFileAccessedDate = Format(objFSO.LastAccessTime, cDateFormat)
        Catch
            SetLastError(Err)
            GetFileAccessedDate = Nothing
        End Try
    End Function

    ''' <summary>
    ''' LastAccessTime as a Date with the same default-Date fallback as GetFileModDateAsDate.
    ''' </summary>
    Public Function GetFileAccessedDateAsDate(ByVal strPath As String) As Date
        Dim objFSO As IO.FileInfo

        Try
            ClearLastError()

            objFSO = New IO.FileInfo(strPath)

            GetFileAccessedDateAsDate = objFSO.LastAccessTime
        Catch
            SetLastError(Err)
            GetFileAccessedDateAsDate = CDate(Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Walks the tree depth first: each subdirectory's files come back from a recursive call and
    ''' are merged in, then the directory's own files are added. Keys and values are both full
    ''' paths, so the SortedList orders them by path. A path that is not a directory comes back as a
    ''' one-entry list holding itself. On failure it records the error, shows a message box and
    ''' returns Nothing.
    ''' </summary>
    Public Function GetAllFileName(ByRef strPath As String) As SortedList
        ' Recursive directory function
        Dim strDir As String
        Dim strFile As String
        Dim lobjAllFiles As SortedList
        Dim strFiles() As String
        Dim strDirs() As String
        Dim lobjRecurseFiles As SortedList
        Dim lngI As Integer

        Try
            ClearLastError()

            'Check if we have a valid directory
            lobjAllFiles = New SortedList

            If Directory.Exists(strPath) Then
                strDirs = Directory.GetDirectories(strPath)
                For Each strDir In strDirs
                    lobjRecurseFiles = GetAllFileName(strDir)

                    For lngI = 0 To lobjRecurseFiles.Count - 1
                        ' GetByIndex returns the value, which equals the key, so each path is
                        ' re-added under its own name.
                        lobjAllFiles.Add(lobjRecurseFiles.GetByIndex(lngI), lobjRecurseFiles.GetByIndex(lngI))
                    Next lngI
                Next strDir

                strFiles = Directory.GetFiles(strPath)
                For Each strFile In strFiles
                    lobjAllFiles.Add(strFile, strFile)
                Next strFile
            Else
                lobjAllFiles.Add(strPath, strPath)
            End If

            Return lobjAllFiles

        Catch
            SetLastError(Err)

            MsgBox(Me.GetType.FullName & ".GetAllFileName: " & Err.Number & ", " & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Clears the destination's read-only flag first because CopyTo with overwrite set to True
    ''' fails on a read-only target. The attribute change has its own Try so a failure there is
    ''' swallowed and the copy is still attempted.
    ''' </summary>
    Public Function CopyFile(ByVal strSFile As String, ByVal strDFile As String) As Boolean
        ' Remove the readonly attribute first!
        Dim fiDestFile As FileInfo
        Dim fiSourceFile As FileInfo

        Try
            ClearLastError()

            fiSourceFile = New FileInfo(strSFile)
            fiDestFile = New FileInfo(strDFile)

            Try
                If fiDestFile.Exists Then
                    'Remove readonly file attributes before overwriting the file.
                    If (fiDestFile.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        fiDestFile.Attributes = fiDestFile.Attributes And Not FileAttributes.ReadOnly
                    End If
                End If
            Catch
            End Try

            fiDestFile = fiSourceFile.CopyTo(strDFile, True)
            CopyFile = True
        Catch
            SetLastError(Err)

            CopyFile = False
        End Try
    End Function

    ''' <summary>
    ''' Scans only the top level of strFolder and returns the Name, without directory, of the
    ''' largest file; the strict comparison keeps the earlier of equal-sized files in GetFiles
    ''' order. If the folder has no files or all are empty, nothing is assigned and Nothing is
    ''' returned.
    ''' </summary>
    Public Function FindLargestFile(ByRef strFolder As String) As String
        ' Returns the name of the largest file in the specified folder
        Dim objFSO As IO.DirectoryInfo
        Dim aobjFiles() As IO.FileInfo
        Dim lobjFile As IO.FileInfo
        Dim lngFileSize As Long
        Dim strFile As String

        Try
            ClearLastError()

            objFSO = New IO.DirectoryInfo(strFolder)
            aobjFiles = objFSO.GetFiles
            lngFileSize = 0

            For Each lobjFile In aobjFiles
                If lngFileSize < lobjFile.Length Then
                    strFile = lobjFile.Name
                    lngFileSize = lobjFile.Length
                End If
            Next lobjFile

            Return strFile
        Catch
            SetLastError(Err)

            Return ""
        End Try 
    End Function

    ''' <summary>
    ''' Refuses blank, \ and / paths with a message box. In test mode it neither clears the
    ''' read-only flag nor deletes, yet still returns True, so a dry run reports each file as
    ''' deleted. Otherwise the read-only flag is cleared first because FileInfo.Delete fails on
    ''' read-only files.
    ''' </summary>
    Public Function DeleteFile(ByRef p_strFileName As String, Optional ByVal p_blnTestMode As Boolean = False) As Boolean
        Dim objFSO As IO.FileInfo

        Try
            ClearLastError()

            If Trim(p_strFileName) = "" Or Trim(p_strFileName) = "\" Or Trim(p_strFileName) = "/" Then
                MsgBox("Illegal File: " + p_strFileName)
                Return False
            Else
                objFSO = New IO.FileInfo(p_strFileName)

                'Remove readonly file attributes before deleting the file.
                If p_blnTestMode = False Then
                    If ((objFSO.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) Then
                        objFSO.Attributes = (objFSO.Attributes And Not FileAttributes.ReadOnly)
                    End If

                    objFSO.Delete()
                End If
                Return True
            End If
        Catch
            SetLastError(Err)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Keeps a file whose last write, or unless p_blnIgnoreLastAccessed is True its last access,
    ''' falls after the cutoff of now minus lngDaysOld days, putting the reason in Information;
    ''' otherwise it hands off to DeleteFile. With lngDaysOld = 30, a file written 10 days ago is
    ''' kept and Information reads "modified" plus that date.
    ''' </summary>
    Public Function DeleteOldFile(ByVal strPath As String, ByVal lngDaysOld As Integer, ByVal p_blnIgnoreLastAccessed As Boolean, Optional ByVal p_blnTestMode As Boolean = False) As Boolean
        Dim dtModDate As Date
        Dim dtCutoffDate As Date
        Dim dtLastAccessed As Date

        Try
            ClearLastError()

            dtCutoffDate = DateAdd(DateInterval.Day, 0 - lngDaysOld, Now)
            dtModDate = GetFileModDateAsDate(strPath)
            ' Both getters call ClearLastError, which empties Information, so the reason below
            ' must be set after these calls to survive.
            dtLastAccessed = GetFileAccessedDateAsDate(strPath)

            If dtModDate > dtCutoffDate Then
                m_strInformation = "modified " & dtModDate
                Return False
            End If

            If Not p_blnIgnoreLastAccessed Then
                If dtLastAccessed > dtCutoffDate Then
                    m_strInformation = "accessed " & dtLastAccessed
                    Return False
                End If
            End If
            ' DeleteFile clears the error state again, so Information is empty whenever this path
            ' is taken.
            DeleteOldFile = DeleteFile(strPath, p_blnTestMode)
        Catch
            SetLastError(Err)
            DeleteOldFile = False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the first four bytes match the ZIP local header signature; otherwise it
    ''' compares characters 131 to 174 of the first 174 bytes with a second fixed 44-character
    ''' pattern. GetFirstBytesFromFile handles its own read errors and returns an empty string,
    ''' which fails both comparisons, so the message box below appears only for exceptions raised in
    ''' this method itself; the same holds for the other signature checks.
    ''' </summary>
    Public Function IsRealZipFile(ByVal strFileName As String) As Boolean
        Dim strRealZipFileSig1 As String
        Dim strRealZipFileSig2 As String
        Dim strData As String

        Try
            ClearLastError()

            ' Four byte signature
            strRealZipFileSig1 = "PK" & Chr(3) & Chr(4)

            ' Signature located at byte 174 when file is lacking the first four bytes (first pattern...)
            ' but it is located at byte 170 if the file containing more than one file, i.e., there is no
            ' zip file name displayed in Window's Explorer.  NOTE:  This covers only a file that is
            ' actually corrupt because the first four bytes are missing.  If the file is moved off and back
            ' onto the disk, it magically starts working again (pun intended) with every explorer that
            ' opens a zip file.  I don't git it.
            strRealZipFileSig2 = "~S" _
                & Chr(150) & "F" & Chr(16) & vbNullChar _
                & Chr(150) & "F" & Chr(16) & vbNullChar _
                & Chr(150) & "F" & Chr(16) & vbNullChar _
                & Chr(150) & "F" & Chr(16) & vbNullChar _
                & Chr(23) & "F" & Chr(16) & vbNullChar _
                & Chr(18) & "@" & Chr(22) & vbNullChar _
                & Chr(151) & "F" & Chr(16) & vbNullChar _
                & Chr(17) & "Z" & Chr(18) & vbNullChar _
                & Chr(151) & "F" & Chr(16) & vbNullChar _
                & "R" & "i" & "c" & "h" & Chr(150) & "F"

            strData = GetFirstBytesFromFile(strFileName, 4)
            If strData = strRealZipFileSig1 Then
                Return True
            Else
                ' Set before the second check so that falling out of the If returns False.
                IsRealZipFile = False

                ' The rightmost 44 characters of a 174-byte read cover bytes 131 through 174; a
                ' file shorter than 174 bytes yields trailing nulls here and so cannot match.
                strData = Microsoft.VisualBasic.Right(GetFirstBytesFromFile(strFileName, 174), 44)

                If strData = strRealZipFileSig2 Then
                    IsRealZipFile = True
                    Exit Function
                End If
            End If
        Catch
            SetLastError(Err)

            MsgBox("Unable to read " & strFileName & ".", MsgBoxStyle.Critical, "Error reading file")

            IsRealZipFile = False
        End Try
    End Function

    Public Function IsRealRarFile(ByVal strFileName As String) As Boolean
        Dim strRealRarFileSig As String
        Dim strData As String

        Try
            ClearLastError()

            ' Four byte signature
            strRealRarFileSig = "Rar!"

            ' A file of fewer than four bytes comes back padded with nulls and fails the
            ' comparison.
            strData = GetFirstBytesFromFile(strFileName, 4)
            If strData = strRealRarFileSig Then
                Return True
            Else
                Return False
            End If
        Catch
            SetLastError(Err)

            MsgBox("Unable to read " & strFileName & ".", MsgBoxStyle.Critical, "Error reading file")

            IsRealRarFile = False
        End Try
    End Function

    Public Function IsRealAceFile(ByVal strFileName As String) As Boolean
        Dim strClue As String
        Dim strData As String

        Try
            ClearLastError()

            ' Seven byte signature
            strClue = "**ACE**"

            ' The seven-character marker is expected at bytes 8 through 14, so the first 14 bytes
            ' are read and the last seven kept.
            strData = GetFirstBytesFromFile(strFileName, 14)
            strData = Microsoft.VisualBasic.Right(strData, 7)
            If strData = strClue Then
                Return True
            Else
                Return False
            End If
        Catch
            SetLastError(Err)

            MsgBox("Unable to read " & strFileName & ".", MsgBoxStyle.Critical, "Error reading file")

            IsRealAceFile = False
        End Try
    End Function

    Public Function IsRealEXEFile(ByVal strFileName As String) As Boolean
        Dim strRealEXEFileSig As String
        Dim strData As String

        Try
            ClearLastError()

            ' 15 byte signature
            strRealEXEFileSig = "MZ" & Chr(144) & vbNullChar & Chr(3) & vbNullChar & vbNullChar & vbNullChar _
                & Chr(4) & vbNullChar & vbNullChar & vbNullChar & Chr(255) & Chr(255) & vbNullChar

            ' All 15 bytes must match the fixed header pattern, not just the MZ prefix.
            strData = GetFirstBytesFromFile(strFileName, 15)
            If strData = strRealEXEFileSig Then
                Return True
            Else
                Return False
            End If
        Catch
            SetLastError(Err)

            MsgBox("Unable to read " & strFileName & ".", MsgBoxStyle.Critical, "Error reading file")

            IsRealEXEFile = False
        End Try
    End Function

    ''' <summary>
    ''' Refuses blank, \ and / with a message box, then deletes the directory and everything under
    ''' it through Directory.Delete with recursive set to True; any exception, such as a read-only
    ''' file inside, is recorded and gives False.
    ''' </summary>
    Public Function Deltree(ByVal p_strPath As String) As Boolean
        Try
            ClearLastError()

            If Trim(p_strPath) = "" Or Trim(p_strPath) = "\" Or Trim(p_strPath) = "/" Then
                MsgBox("Illegal Dir: " + p_strPath)
                Return False
            End If

            Directory.Delete(p_strPath, True)
            Return True
        Catch
            SetLastError(Err)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates a directory after first creating any missing ancestors through recursion, stopping
    ''' at an existing ancestor or an empty parent. Unlike the other methods it does not touch the
    ''' last-error fields and reports any failure only as False.
    ''' </summary>
    Public Function CreateTree(ByVal strPath As String) As Boolean
        ' Recursive create directory function
        Dim strParentDir As String

        Try
            ' The backslash search starts one character before the end so a trailing backslash is
            ' ignored: "C:\a\b\" gives parent "C:\a\", which gives "C:\", which gives "" and ends
            ' the chain; a path with no backslash has no parent.
            strParentDir = Microsoft.VisualBasic.Left(strPath, InStrRev(strPath, "\", Len(strPath) - 1))

            'Is there a parent dir, and does it exist?
            If strParentDir <> "" Then
                If Directory.Exists(strParentDir) = False Then
                    If CreateTree(strParentDir) = False Then
                        Return False
                    End If
                End If
            End If
            Directory.CreateDirectory(strPath)

            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Compares two files in 524288-byte blocks, returning False as soon as a block's byte count or
    ''' any byte differs, and True when both reach the end together. DoEvents after each read keeps
    ''' the window responsive during long comparisons.
    ''' </summary>
    Friend Function AreFilesExactDuplicates(ByVal p_strFile1 As String, ByVal p_strFile2 As String) As Boolean
        Dim fsOutStream1 As FileStream
        Dim fsOutStream2 As FileStream

        ' An upper bound of 524288 makes 524289 slots; only the first 524288 are ever read into.
        Dim baData1(524288) As Byte
        Dim baData2(524288) As Byte

        Dim i As Integer

        Dim lngBytesRead1 As Integer
        Dim lngBytesRead2 As Integer

        Try
            fsOutStream1 = IO.File.Open(p_strFile1, FileMode.Open, FileAccess.Read, FileShare.Read)
            fsOutStream2 = IO.File.Open(p_strFile2, FileMode.Open, FileAccess.Read, FileShare.Read)

            ' Seeded with 1 so the loop runs at least once; it stops after a Read on the first
            ' file returns 0, and since the counts must match at that point the second file has
            ' ended too.
            lngBytesRead1 = 1

            Do While lngBytesRead1 > 0
                lngBytesRead1 = fsOutStream1.Read(baData1, 0, 524288)
                System.Windows.Forms.Application.DoEvents()

                lngBytesRead2 = fsOutStream2.Read(baData2, 0, 524288)
                System.Windows.Forms.Application.DoEvents()

                If lngBytesRead1 <> lngBytesRead2 Then
                    fsOutStream1.Close()
                    fsOutStream2.Close()
                    Return False
                End If
                For i = 0 To lngBytesRead1 - 1
                    If baData1(i) <> baData2(i) Then
                        fsOutStream1.Close()
                        fsOutStream2.Close()
                        Return False
                    End If
                Next i
            Loop

            fsOutStream1.Close()
            fsOutStream2.Close()

            Return True
        Catch fe As Exception
            Try
                fsOutStream1.Close()
            Catch
            End Try
            Try
                fsOutStream2.Close()
            Catch
            End Try

            ' On an exception the user chooses: Abort ends the whole program with End, Retry calls
            ' this method again from scratch, and Ignore treats the files as duplicates by
            ' returning True.
            Select Case MessageBox.Show("The error is: " & fe.Message & vbCrLf & "What do you want to do?", "Error comparing files", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Error)
                Case DialogResult.Abort
                    End
                Case DialogResult.Retry
                    Return AreFilesExactDuplicates(p_strFile1, p_strFile2)
                Case DialogResult.Ignore
                    Return True
            End Select

            ' Reached only if the dialog returns something other than the three listed buttons.
            Return False
        End Try
    End Function
End Class
End Namespace
