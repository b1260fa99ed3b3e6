' Copies, updates and prunes folder trees, and reports every step through events so that a form
' can show progress. The public entry methods (EmptyFolder, RemoveOldFile, RemoveEmptySubFolders,
' UpdateTree, CopyTree) log a header, then run a recursive private worker starting at SourceDir,
' and finally clear the status bar. Work on single files is handed to a FileUtilities instance,
' and its result or error fields decide what gets logged. The test-mode and hide-skipped flags are
' set once in the constructor and read by every worker. The copy and update paths refuse to run in
' test mode, while the delete paths run but only report what they would delete.
Imports System.IO
Imports System.Text


Namespace DiskBench.ElraVan.Common
''' <summary>
''' A class to make several operations on filessystem
''' </summary>
''' <remarks></remarks>
Class FileTree

#Region " compare classes "
    ''' <summary>
    ''' File last write time comparer;
    ''' allow sorting for delete oldest files in EmptyFolder
    ''' </summary>
    ''' <remarks></remarks>
    Public Class FileDateComparer
        Implements IComparer

        ''' <summary>
        ''' Casts both objects to FileInfo and compares their LastWriteTime, so Array.Sort puts the
        ''' oldest file first. pEmptyFolder relies on that order to keep the newest files. Any other
        ''' object type throws an InvalidCastException.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim info_x As System.IO.FileInfo = CType(x, System.IO.FileInfo)
            Dim info_y As System.IO.FileInfo = CType(y, System.IO.FileInfo)

            Compare = DateTime.Compare(info_x.LastWriteTime, info_y.LastWriteTime)
        End Function

    End Class

#End Region

    'Public variables
    Public SourceDir As String
    Public DestinationDir As String
    ''' <summary>
    ''' When True, pCopyFile and CreatePath log only failures and leave out their success lines.
    ''' Errors and skips are logged either way.
    ''' </summary>
    Public OnlyLogErrors As Boolean = False
    ''' <summary>
    ''' Read only by pUpdateFile. When True, a destination file that already exists is left alone
    ''' even if the source is newer.
    ''' </summary>
    Public DontReplaceExistingFiles As Boolean = False

    'Private variables
    Private m_blnTestMode As Boolean = False
    ''' <summary>
    ''' When True, the "skipped" and "read only" messages are not logged. Errors are still logged,
    ''' and the FileSkipped events are still raised.
    ''' </summary>
    Private m_blnHideSkipped As Boolean = False
    Private m_FU As FileUtilities
    ''' <summary>
    ''' Holds the extensions to skip, with each one upper-cased and used as both item and key.
    ''' CheckExtension looks up the key, and ListExtensionsToSkip walks the items in the order they
    ''' were added.
    ''' </summary>
    Private m_colExt As New Collection 'Extension to skip

    ''' <summary>
    ''' The source and destination can also be changed later through the public fields. The two
    ''' flags cannot, because they are private and set only here.
    ''' </summary>
    Public Sub New(ByVal p_strSourceDir As String, ByVal p_strDestinationDir As String, ByVal p_blnTestMode As Boolean, ByVal p_blnHideSkipped As Boolean)
        SourceDir = p_strSourceDir
        DestinationDir = p_strDestinationDir
        m_blnTestMode = p_blnTestMode
        m_blnHideSkipped = p_blnHideSkipped
        m_FU = New FileUtilities
    End Sub

    ''' <summary>
    ''' Uses an empty mask and keeps 0 files, so every file is passed to DeleteOldFile.
    ''' </summary>
    Public Sub EmptyFolder(ByVal p_intDaysToKeep As Integer, ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepFolders As Boolean, ByVal p_blnRecurseSubdirectories As Boolean, ByVal p_blnKeepReadOnly As Boolean)

        EmptyFolder(String.Empty, p_intDaysToKeep, 0, p_blnIgnoreLastAccessed, p_blnKeepFolders, p_blnRecurseSubdirectories, p_blnKeepReadOnly)

    End Sub

    ''' <summary>
    ''' Keeps 0 files, so intFiles in pEmptyFolder starts at the file count and never reaches zero.
    ''' </summary>
    Public Sub EmptyFolder(ByVal p_strFileMask As String, ByVal p_intDaysToKeep As Integer, ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepFolders As Boolean, ByVal p_blnRecurseSubdirectories As Boolean, ByVal p_blnKeepReadOnly As Boolean)

        EmptyFolder(p_strFileMask, p_intDaysToKeep, 0, p_blnIgnoreLastAccessed, p_blnKeepFolders, p_blnRecurseSubdirectories, p_blnKeepReadOnly)

    End Sub

    ''' <summary>
    ''' The result of pEmptyFolder is thrown away, so callers learn about skipped or failed items
    ''' only through the events.
    ''' </summary>
    Public Sub EmptyFolder(ByVal p_strFileMask As String, ByVal p_intDaysToKeep As Integer, ByVal p_intFilesToKeep As Integer, _
                               ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepFolders As Boolean, _
                               ByVal p_blnRecurseSubdirectories As Boolean, ByVal p_blnKeepReadOnly As Boolean)
        SendInfo("Delete everything in " & SourceDir & " older than " & p_intDaysToKeep & " days")

        If m_blnTestMode Then
            SendInfo("...NOT... I'm in test mode!")
        End If
        SendInfo(" ")

        ' In test mode the worker still runs, and DeleteOldFile and DeleteFolder are told to
        ' report without deleting.
        pEmptyFolder(SourceDir, p_strFileMask, p_intDaysToKeep, p_intFilesToKeep, p_blnIgnoreLastAccessed, p_blnKeepFolders, p_blnRecurseSubdirectories, p_blnKeepReadOnly)

        SendUpdateStatusBar("")
        SendInfo(" ")

    End Sub

    Public Sub RemoveOldFile(ByVal p_intDaysToKeep As Integer, ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepReadOnly As Boolean)

        RemoveOldFile(String.Empty, p_intDaysToKeep, p_blnIgnoreLastAccessed, p_blnKeepReadOnly)

    End Sub

    ''' <summary>
    ''' SourceDir is passed on as the path of a single file, not as a folder.
    ''' </summary>
    Public Sub RemoveOldFile(ByVal p_strFileMask As String, ByVal p_intDaysToKeep As Integer, ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepReadOnly As Boolean)
        SendInfo("Deleting " & SourceDir & " if it's older than " & p_intDaysToKeep & " days")

        If m_blnTestMode Then
            SendInfo("...NOT... I'm in test mode!")
        End If
        SendInfo(" ")

        pRemoveOldFile(SourceDir, p_strFileMask, p_intDaysToKeep, p_blnIgnoreLastAccessed, p_blnKeepReadOnly)

        SendUpdateStatusBar("")
        SendInfo(" ")

    End Sub

    Public Sub RemoveEmptySubFolders(ByVal p_blnKeepReadOnly As Boolean)

        SendInfo("Delete all folders in " & SourceDir & " not containing any files")

        If m_blnTestMode Then
            SendInfo("...NOT... I'm in test mode!")
        End If
        SendInfo(" ")

        ' Only the direct subfolders of SourceDir are checked, and the worker does not recurse.
        pRemoveEmptySubFolders(SourceDir, p_blnKeepReadOnly)

        SendUpdateStatusBar("")
        SendInfo(" ")
    End Sub

    Public Function UpdateTree() As Boolean

        Try

            SendInfo("Update files in " & DestinationDir & " with files from " & SourceDir)

            ' The check happens before any work starts. The Finally block still runs on this early
            ' return, so the status bar is cleared here too.
            If m_blnTestMode Then
                SendInfo("Test mode not implemented!")
                Return False
            Else
                SendInfo(" ")
                ' ListExtensionsToSkip builds its string once for the test and again for the
                ' message. The header is shown only when at least one extension has been
                ' registered.
                If Trim(ListExtensionsToSkip) <> "" Then
                    SendInfo("Skipping: " & ListExtensionsToSkip())
                    SendInfo(" ")
                End If
                ' Returns False if any file or folder under the tree failed, even though the
                ' others were still processed.
                If pUpdateTree(SourceDir, DestinationDir) Then
                    SendInfo(" ")
                    SendInfo("OK!")
                    Return True
                Else
                    SendInfo(" ")
                    SendInfo("There where some errors!", Color.Red)
                    Return False
                End If
            End If
        Catch ex As Exception
            SendInfo(String.Format("{0}.{1}: {2}", _
                 Me.GetType().FullName, _
                 System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                 ex.Message), Color.Red)

            Return False
        Finally
            SendUpdateStatusBar("")
            SendInfo(" ")
        End Try

    End Function

    Public Function CopyTree() As Boolean

        Try

            SendInfo("Copies files from " & SourceDir & " to " & DestinationDir)

            ' CopyTree differs from UpdateTree only in its worker. pCopyTree copies every file and
            ' does not compare dates.
            If m_blnTestMode Then
                SendInfo("Test mode not implemented!")
                Return False
            Else
                SendInfo(" ")
                If Trim(ListExtensionsToSkip) <> "" Then
                    SendInfo("Skipping: " & ListExtensionsToSkip())
                    SendInfo(" ")
                End If
                If pCopyTree(SourceDir, DestinationDir) Then
                    SendInfo(" ")
                    SendInfo("OK!")
                    Return True
                Else
                    SendInfo(" ")
                    SendInfo("There where some errors!", Color.Red)
                    Return False
                End If
            End If
        Catch ex As Exception
            SendInfo(String.Format("{0}.{1}: {2}", _
                 Me.GetType().FullName, _
                 System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                 ex.Message), Color.Red)

            Return False
        Finally
            SendUpdateStatusBar("")
            SendInfo(" ")
        End Try

    End Function

    ''' <summary>
    ''' Adding the same extension twice (in any letter case) fails because the key already exists.
    ''' The resulting exception is caught and logged in red, and the set is left unchanged.
    ''' </summary>
    Public Sub ExtensionToSkip(ByVal strExtension As String)
        Try
            m_colExt.Add(UCase(strExtension), UCase(strExtension))
        Catch ex As Exception
            Dim strText As String = String.Format("{0}.{1}: {2}", _
                Me.GetType().FullName, _
                System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                ex.Message)
            SendInfo(strText, Color.Red)
        End Try
    End Sub

    ''' <summary>
    ''' Upper-cases the query so that ".jpg" and ".JPG" match the same entry. A match depends on the
    ''' extension being in the same form as the value registered, because the input string is not
    ''' otherwise normalised. Any exception counts as "not skipped".
    ''' </summary>
    Public Function CheckExtension(ByVal strExtension As String) As Boolean
        Try
            Return m_colExt.Contains(UCase(strExtension))
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function ListExtensionsToSkip() As String
        Dim strText As New StringBuilder
        Try
            Dim intCont As Integer
            ' Collection indexes start at 1. The first item is written bare and each later one
            ' gets a ", " prefix, so ".TMP" and ".BAK" give ".TMP, .BAK". An empty collection
            ' gives "".
            For intCont = 1 To m_colExt.Count
                If intCont = 1 Then
                    strText.Append(CStr(m_colExt(intCont)))
                Else
                    strText.Append(", ")
                    strText.Append(CStr(m_colExt(intCont)))
                End If
            Next
            Return strText.ToString
        Catch ex As Exception
            Return strText.ToString
        End Try
    End Function

    ''' <summary>
    ''' Walks the source tree depth-first, handling subfolders before the files of the current
    ''' folder. A failure in one child sets the result to False but does not stop its siblings. When
    ''' the source path is not an existing folder, it is treated as one file and updated directly
    ''' into the destination path.
    ''' </summary>
    Private Function pUpdateTree(ByVal p_strSPath As String, ByVal p_strDPath As String) As Boolean
        Try

            If m_blnTestMode Then
                SendInfo("TestMode not implemented in pUpdateTree!")
                Return False
            End If

            Dim blnReturn As Boolean = True
            Dim objSDir As DirectoryInfo
            Dim objSSubDir As DirectoryInfo
            Dim objSSubDirs() As DirectoryInfo
            Dim objSFile As FileInfo
            Dim objSFiles() As FileInfo

            ' An empty path would be resolved relative to the working directory, so both empty
            ' inputs are rejected before any DirectoryInfo is built.
            If p_strSPath = "" Then
                SendInfo("No Source path!", Color.Red)
                Return False
            End If

            If p_strDPath = "" Then
                SendInfo("No Destination path!", Color.Red)
                Return False
            End If

            SendUpdateStatusBar("Get directory info for " & p_strSPath)
            objSDir = New DirectoryInfo(p_strSPath)
            If objSDir.Exists Then

                ' Refuses a destination that lies under the source, as with source C:\Data and
                ' destination C:\Data\Copy. Without this check, the folders created in the
                ' destination would show up in the source listing, and the recursion would never
                ' end.
                If StringUtilities.StartsWith(StringUtilities.CheckPathEnding(p_strDPath), StringUtilities.CheckPathEnding(p_strSPath)) Then
                    SendInfo(p_strDPath & " starts with " & p_strSPath & ", skipping...", Color.Red)
                    Return False
                End If

                SendUpdateStatusBar("Get directory info for " & p_strDPath)

                Dim objDDir As DirectoryInfo
                objDDir = New DirectoryInfo(p_strDPath)
                If Not objDDir.Exists Then
                    SendUpdateStatusBar("Create path " & p_strDPath)
                    ' Creates the whole missing chain of parents. If that fails, this branch is
                    ' abandoned before any child is visited.
                    If Not CreatePath(p_strDPath) Then Return False
                End If

                objSSubDirs = objSDir.GetDirectories
                ' DoEvents lets the form repaint and handle input during long walks, so event
                ' handlers can run between steps of this loop.
                For Each objSSubDir In objSSubDirs

                    'Allows the Panel1.Handle to get around the WaitMessage
                    Application.DoEvents()

                    'Recurse into the subdir to copy them.
                    If Not pUpdateTree(objSSubDir.FullName, StringUtilities.CheckPathEnding(p_strDPath) & objSSubDir.Name) Then blnReturn = False
                Next

                SendUpdateStatusBar(p_strSPath)
                'Allows the Panel1.Handle to get around the WaitMessage
                Application.DoEvents()
                objSFiles = objSDir.GetFiles
                For Each objSFile In objSFiles

                    'Allows the Panel1.Handle to get around the WaitMessage
                    Application.DoEvents()
                    If Not pUpdateFile(objSFile.FullName, StringUtilities.CheckPathEnding(p_strDPath) & objSFile.Name) Then blnReturn = False

                Next
            Else

                ' Also handles a recursive call whose source folder disappeared after it was
                ' listed, because it then takes the single-file branch.
                If Not pUpdateFile(p_strSPath, p_strDPath) Then blnReturn = False

            End If

            Return blnReturn

        Catch ex As Exception

            Dim strText As String = String.Format("{0}.{1}: {2}", _
                Me.GetType().FullName, _
                System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                ex.Message)

            SendInfo(strText, Color.Red)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Mirrors pUpdateTree step for step. The only difference is that each file goes to pCopyFile,
    ''' which copies it no matter what dates or extensions are involved.
    ''' </summary>
    Private Function pCopyTree(ByVal p_strSPath As String, ByVal p_strDPath As String) As Boolean
        Try

            If m_blnTestMode Then
                SendInfo("TestMode not implemented in pCopyTree!")
                Return False
            End If

            Dim blnReturn As Boolean = True
            Dim objSDir As DirectoryInfo
            Dim objSSubDir As DirectoryInfo
            Dim objSSubDirs() As DirectoryInfo
            Dim objSFile As FileInfo
            Dim objSFiles() As FileInfo

            If p_strSPath = "" Then
                SendInfo("No Source path!", Color.Red)
                Return False
            End If

            If p_strDPath = "" Then
                SendInfo("No Destination path!", Color.Red)
                Return False
            End If

            SendUpdateStatusBar("Get directory info for " & p_strSPath)
            objSDir = New DirectoryInfo(p_strSPath)
            If objSDir.Exists Then

                If StringUtilities.StartsWith(StringUtilities.CheckPathEnding(p_strDPath), StringUtilities.CheckPathEnding(p_strSPath)) Then
                    SendInfo(p_strDPath & " starts with " & p_strSPath & ", skipping...", Color.Red)
                    Return False
                End If

                SendUpdateStatusBar("Get directory info for " & p_strDPath)

                Dim objDDir As DirectoryInfo
                objDDir = New DirectoryInfo(p_strDPath)
                If Not objDDir.Exists Then
                    SendUpdateStatusBar("Create path " & p_strDPath)
                    If Not CreatePath(p_strDPath) Then Return False
                End If

                objSSubDirs = objSDir.GetDirectories
                For Each objSSubDir In objSSubDirs

                    'Allows the Panel1.Handle to get around the WaitMessage
                    Application.DoEvents()

                    'Recurse into the subdir to copy them.
                    If Not pCopyTree(objSSubDir.FullName, StringUtilities.CheckPathEnding(p_strDPath) & objSSubDir.Name) Then blnReturn = False
                Next

                SendUpdateStatusBar(p_strSPath)
                'Allows the Panel1.Handle to get around the WaitMessage
                Application.DoEvents()
                objSFiles = objSDir.GetFiles
                For Each objSFile In objSFiles

                    'Allows the Panel1.Handle to get around the WaitMessage
                    Application.DoEvents()
                    If Not pCopyFile(objSFile.FullName, StringUtilities.CheckPathEnding(p_strDPath) & objSFile.Name) Then blnReturn = False

                Next
            Else

                If Not pCopyFile(p_strSPath, p_strDPath) Then blnReturn = False

            End If

            Return blnReturn

        Catch ex As Exception

            Dim strText As String = String.Format("{0}.{1}: {2}", _
                Me.GetType().FullName, _
                System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                ex.Message)

            SendInfo(strText, Color.Red)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' A file whose extension is on the skip list returns True, so skipping is not an error. If the
    ''' destination exists, it is replaced only when DontReplaceExistingFiles is False and the
    ''' source modification date is strictly later. For example, with equal dates nothing is copied
    ''' and the result is True. A missing destination is always copied.
    ''' </summary>
    Private Function pUpdateFile(ByVal p_strSFile As String, ByVal p_strDFile As String) As Boolean
        Try

            If m_blnTestMode Then
                SendInfo("TestMode not implemented in pUpdateFile!")
                Return False
            End If

            Dim blnReturn As Boolean = True
            If Not CheckExtension(StringUtilities.ExtractExtension(p_strSFile)) Then

                Dim objDFile As New FileInfo(p_strDFile)
                If objDFile.Exists Then
                    If Not DontReplaceExistingFiles Then 'Replace
                        ' Both dates come from FileUtilities. Because the test is a strict
                        ' greater-than, an older source never overwrites a newer destination.
                        If m_FU.GetFileModDate(p_strSFile) > m_FU.GetFileModDate(p_strDFile) Then
                            blnReturn = pCopyFile(p_strSFile, p_strDFile)
                        End If
                    End If
                Else
                    blnReturn = pCopyFile(p_strSFile, p_strDFile)

                End If
            End If
            Return blnReturn

        Catch ex As Exception

            Dim strText As String = String.Format("{0}.{1}: {2}", _
                Me.GetType().FullName, _
                System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                ex.Message)

            ' The exception text is not logged here. Only the file name and the two folders are
            ' reported.
            SendInfo("Failed to update file " & StringUtilities.ExtractFilename(p_strSFile) & " from " & _
                     StringUtilities.ExtractPath(p_strSFile) & " to " & StringUtilities.ExtractPath(p_strDFile), _
                     Color.Red)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' The source length is read before the copy, so FileCopied reports the size that was
    ''' transferred. That event is raised only when FileUtilities.CopyFile returns True.
    ''' </summary>
    Private Function pCopyFile(ByVal p_strSFile As String, ByVal p_strDFile As String) As Boolean
        Try

            If m_blnTestMode Then
                SendInfo("TestMode not implemented in pCopyFile!")
                Return False
            End If

            ' A missing source throws when Length is read, so that case ends up in the Catch block
            ' as a failed copy.
            Dim objFile As New FileInfo(p_strSFile)
            Dim lngByteTransferred As Long = objFile.Length
            If m_FU.CopyFile(p_strSFile, p_strDFile) Then
                If Not OnlyLogErrors Then
                    SendInfo("File " & StringUtilities.ExtractFilename(p_strSFile) & " copied from " & _
                             StringUtilities.ExtractPath(p_strSFile) & " to " & StringUtilities.ExtractPath(p_strDFile), _
                             Color.Black)
                End If
                RaiseEvent FileCopied(lngByteTransferred)

                Return True
            Else
                SendInfo("Failed to copy file " & StringUtilities.ExtractFilename(p_strSFile) & " from " & _
                         StringUtilities.ExtractPath(p_strSFile) & " to " & StringUtilities.ExtractPath(p_strDFile), _
                         Color.Red)
                Return False
            End If

        Catch ex As Exception

            Dim strText As String = String.Format("{0}.{1}: {2}", _
                Me.GetType().FullName, _
                System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                ex.Message)

            SendInfo("Failed to copy file " & StringUtilities.ExtractFilename(p_strSFile) & " from " & _
                     StringUtilities.ExtractPath(p_strSFile) & " to " & StringUtilities.ExtractPath(p_strDFile), _
                     Color.Red)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates a folder and, by recursing on the parent path from ExtractPath, any missing
    ''' ancestors above it, with the top-most ancestor created first. The recursion stops at the
    ''' first folder that exists.
    ''' </summary>
    Public Function CreatePath(ByVal p_strPath As String) As Boolean
        Try

            If m_blnTestMode Then
                SendInfo("TestMode not implemented in CreatePath!")
                Return False
            End If

            If p_strPath = "" Then Return False

            ' A bare drive such as "C:" cannot be created. Returning False ends the recursion
            ' there, so a path on a drive that does not exist fails.
            If Len(p_strPath) = 2 And Right(p_strPath, 1) = ":" Then Return False

            ' The trailing separator is removed first so that ExtractPath gives the parent and not
            ' the same folder.
            p_strPath = StringUtilities.RemovePathEnding(p_strPath)
            Dim objDir As New DirectoryInfo(p_strPath)

            If Not objDir.Exists Then
                Dim strRootPath As String = StringUtilities.ExtractPath(p_strPath)
                ' An empty parent means there is nowhere left to climb. This is logged, and the
                ' recursive call with "" then returns False.
                If strRootPath = "" Then SendInfo(p_strPath & " does not exist!", Color.Red)
                If Not CreatePath(strRootPath) Then Return False
                objDir.Create()

                ' Raised once for each folder that is actually created, parents included. Creating
                ' three missing levels therefore raises it three times.
                RaiseEvent FolderCreated()

                If Not OnlyLogErrors Then
                    SendInfo("Folder " & p_strPath & " created")
                End If
            End If

            Return True

        Catch ex As Exception

            Dim strText As String = String.Format("{0}.{1}: {2}", _
                Me.GetType().FullName, _
                System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                ex.Message)

            SendInfo("Failed to create folder " & p_strPath, Color.Red)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the folder ends up with nothing left in it: no file was saved,
    ''' skipped or left undeleted, and no subfolder was skipped. The caller uses that result to
    ''' decide whether to delete this folder. Subfolders are handled first, so an emptied child can
    ''' be removed before its parent's files are looked at.
    ''' </summary>
    Private Function pEmptyFolder(ByVal p_strPath As String, ByVal p_strFileMask As String, ByVal p_intDaysToKeep As Integer, ByVal p_intFilesToKeep As Integer, _
                               ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepFolders As Boolean, _
                               ByVal p_blnRecurseSubdirectories As Boolean, ByVal p_blnKeepReadOnly As Boolean) As Boolean

        Dim objDir As DirectoryInfo
        Dim objSubDir As DirectoryInfo
        Dim objSubDirs() As DirectoryInfo
        Dim objFile As FileInfo
        Dim objFiles() As FileInfo

        Dim strAction As String = String.Empty
        Dim blnReturn As Boolean = True

        Try
            ' Blocks an empty path and bare root separators so the walk can never start at the
            ' root of the current drive.
            If Trim(p_strPath) = "" Or Trim(p_strPath) = "\" Or Trim(p_strPath) = "/" Then
                SendInfo("Illegal Dir: '" & p_strPath & "'")
                Return False
            End If

            objDir = New DirectoryInfo(p_strPath)

            If objDir.Exists Then
                If p_blnRecurseSubdirectories Then
                    'try to process subdirectories
                    strAction = "Process folders"
                    objSubDirs = objDir.GetDirectories
                    For Each objSubDir In objSubDirs
                        'Allows the Panel1.Handle to get around the WaitMessage
                        Application.DoEvents()
                        ' A True result means the child was emptied completely. It is then removed
                        ' unless KeepFolders is set. A child that keeps anything makes this folder
                        ' non-empty as well.
                        If pEmptyFolder(objSubDir.FullName, p_strFileMask, p_intDaysToKeep, p_intFilesToKeep, p_blnIgnoreLastAccessed, p_blnKeepFolders, p_blnRecurseSubdirectories, p_blnKeepReadOnly) Then
                            'folder actual empty
                            If Not p_blnKeepFolders AndAlso DeleteFolder(objSubDir.FullName, p_blnKeepReadOnly) Then
                                RaiseEvent FolderDeleted(objSubDir.FullName)
                            End If
                        Else
                            blnReturn = False
                            If Not m_blnHideSkipped Then
                                SendInfo("Folder " & objSubDir.FullName & " skipped", Color.Blue)
                            End If
                        End If
                    Next
                End If

                strAction = "Process files"

                'Allows the Panel1.Handle to get around the WaitMessage
                SendUpdateStatusBar(p_strPath)
                Application.DoEvents()
                objFiles = objDir.GetFiles()

                'sort files by last write time ascending
                Array.Sort(objFiles, New FileDateComparer)
                ' Gives how many of the oldest files are still candidates for deletion. For
                ' example, 10 files with 3 to keep gives 7: the 7 oldest go to DeleteOldFile, and
                ' the 3 newest are saved. If the keep count is larger than the number of files,
                ' the Max clamps the result to 0 and every file is saved.
                Dim intFiles As Integer = Math.Max(objFiles.Length - p_intFilesToKeep, 0)

                Dim strFileName As String                   'file name
                Dim strReason As String                     'reason to no delete
                Dim lngBytesDeleted As Long                 'file size

                For Each objFile In objFiles
                    'Allows the Panel1.Handle to get around the WaitMessage
                    Application.DoEvents()
                    strFileName = objFile.FullName
                    lngBytesDeleted = objFile.Length
                    ' Once the candidate count reaches zero, every remaining (newer) file is kept.
                    ' Keeping one also makes this folder count as non-empty.
                    If intFiles = 0 Then
                        'keep these files
                        blnReturn = False
                        SendInfo("File " & strFileName & " saved", Color.Green)
                        RaiseEvent FileSkipped(strFileName, lngBytesDeleted)
                    Else
                        ' DeleteOldFile applies the mask, the age, the last-accessed rule and the
                        ' read-only rule. It also receives the test-mode flag, so in test mode a
                        ' True result means the file would have been deleted.
                        If m_FU.DeleteOldFile(strFileName, p_strFileMask, p_intDaysToKeep, p_blnIgnoreLastAccessed, m_blnTestMode, p_blnKeepReadOnly) Then
                            'is deleted /(not) in test mode
                            If m_blnTestMode Then
                                SendInfo("File " & strFileName & " (not)deleted")
                                RaiseEvent FileDeleted(strFileName & " (not)deleted", lngBytesDeleted)
                            Else
                                SendInfo("File " & strFileName & " deleted")
                                RaiseEvent FileDeleted(strFileName, lngBytesDeleted)
                            End If
                        Else
                            'is not deleted
                            blnReturn = False
                            ' A zero error number is read as a deliberate skip, with its reason in
                            ' Information, logged in blue. Any other value is a real failure,
                            ' logged in red with its description.
                            If m_FU.LastErrorNumber = 0 Then ' File was skipped
                                If m_FU.Information <> "" Then strReason = " (" & m_FU.Information & ")" Else strReason = ""
                                If Not m_blnHideSkipped Then
                                    SendInfo("File " & strFileName & " skipped" & strReason, Color.Blue)
                                End If
                                RaiseEvent FileSkipped(strFileName, lngBytesDeleted)
                            Else
                                If m_FU.LastErrorDescription <> "" Then strReason = " (" & m_FU.LastErrorDescription & ")" Else strReason = ""
                                SendInfo("File " & strFileName & " not deleted" & strReason, Color.Red)
                                RaiseEvent FileNotDeleted(strFileName, lngBytesDeleted)

                            End If
                        End If
                        ' The count goes down for every candidate tried, whether it was deleted,
                        ' skipped or failed. So the newest files kept are counted by their
                        ' position, not by how many files survive.
                        intFiles -= 1
                    End If
                Next
            Else
                SendInfo("Folder " & p_strPath & " does not exist")
            End If

            Return blnReturn
        Catch ex As UnauthorizedAccessException
            Try
                SendInfo(ex.Message, Color.Red)
            Catch
            End Try
            Return False
        Catch ex As Exception

            ' The logging sits in its own Try so that an error raised by an event handler cannot
            ' escape this handler.
            Try
                ' These are Visual Basic runtime error numbers. strAction tells whether the
                ' failure happened while listing folders or while handling files.
                Select Case Err.Number
                    Case 53
                        SendInfo("File not found (" & p_strPath & ") (" & strAction & ")", Color.Red)

                    Case 70 ' Permission denied
                        SendInfo("Permission denied (" & p_strPath & ")", Color.Red)

                    Case 76 'Path not found
                        SendInfo("Path not found (" & p_strPath & ") (" & strAction & ")", Color.Red)

                    Case Else
                        Dim strText As String = String.Format("{0}.{1}: {2}", _
                             Me.GetType().FullName, _
                             System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                             ex.Message)

                        SendInfo(strText, Color.Red)
                End Select
            Catch
            End Try
            Return False
        End Try

    End Function

    ''' <summary>
    ''' A subfolder counts as empty when it has no files directly inside it. Subfolders nested
    ''' inside it are not examined, so a folder that holds only other folders still goes to
    ''' DeleteFolder.
    ''' </summary>
    Private Function pRemoveEmptySubFolders(ByVal p_strPath As String, ByVal p_blnKeepReadOnly As Boolean) As Boolean
        Dim blnReturn As Boolean = True
        Dim objDir As DirectoryInfo
        Dim objSubDirs() As DirectoryInfo
        Dim objSubDir As DirectoryInfo

        Try
            If Trim(p_strPath) = "" Or Trim(p_strPath) = "\" Or Trim(p_strPath) = "/" Then
                SendInfo("Illegal Dir: '" & p_strPath & "'")
                Return False
            End If

            objDir = New DirectoryInfo(p_strPath)

            If objDir.Exists Then

                objSubDirs = objDir.GetDirectories
                For Each objSubDir In objSubDirs

                    'Allows the Panel1.Handle to get around the WaitMessage
                    Application.DoEvents()
                    ' The result of DeleteFolder is ignored, so a failed delete is only logged by
                    ' DeleteFolder. It does not change this method's return value.
                    If objSubDir.GetFiles.Length = 0 Then
                        'Folder is empty, go for delete
                        DeleteFolder(objSubDir.FullName, p_blnKeepReadOnly)
                    Else
                        blnReturn = False
                        If Not m_blnHideSkipped Then
                            SendInfo("Folder " & objSubDir.FullName & " skipped", Color.Blue)
                        End If
                    End If
                Next
            Else
                SendInfo("Folder " & p_strPath & " does not exist")
            End If

            Return blnReturn
        Catch ex As Exception
            If Err.Number = 70 Then
                SendInfo("Permission denied (" & p_strPath & ")", Color.Red)
            Else
                Dim strText As String = String.Format("{0}.{1}: {2}", _
                     Me.GetType().FullName, _
                     System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                     ex.Message)

                SendInfo(strText, Color.Red)
            End If

            Return False
        End Try

    End Function

    ''' <summary>
    ''' The path must name a single file. A missing file is logged but still returns True, because
    ''' nothing was refused.
    ''' </summary>
    Private Function pRemoveOldFile(ByVal p_strFileName As String, ByVal p_strFileMask As String, ByVal p_intDaysToKeep As Integer, ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepReadOnly As Boolean) As Boolean
        Dim blnReturn As Boolean = True
        Dim objFile As FileInfo
        Try
            If Trim(p_strFileName) = "" Or Trim(p_strFileName) = "\" Or Trim(p_strFileName) = "/" Then
                SendInfo("Illegal File: '" & p_strFileName & "'")
                Return False
            End If

            objFile = New FileInfo(p_strFileName)

            If objFile.Exists Then
                'is old correct
                If m_FU.DeleteOldFile(p_strFileName, p_strFileMask, p_intDaysToKeep, p_blnIgnoreLastAccessed, m_blnTestMode, p_blnKeepReadOnly) Then
                    'is deleted /(not) in test mode
                    If m_blnTestMode Then
                        SendInfo("File " & p_strFileName & " (not)deleted")
                    Else
                        SendInfo("File " & p_strFileName & " deleted")
                    End If
                Else
                    'is not deleted
                    blnReturn = False
                    SendInfo("File " & p_strFileName & " not deleted")
                End If
            Else
                SendInfo("File " & p_strFileName & " does not exist")
            End If

            Return blnReturn

        Catch ex As Exception
            Dim strText As String = String.Format("{0}.{1}: {2}", _
                 Me.GetType().FullName, _
                 System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                 ex.Message)

            SendInfo(strText, Color.Red)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Refuses read-only folders when KeepReadOnly is set. Otherwise it clears the read-only
    ''' attribute and deletes the folder. The delete is non-recursive, so it succeeds only on an
    ''' empty folder. In test mode nothing changes on disk, but the method still returns True.
    ''' </summary>
    Public Function DeleteFolder(ByVal p_strPath As String, ByVal p_blnKeepReadOnly As Boolean) As Boolean
        Try
            If Trim(p_strPath) = "" Or Trim(p_strPath) = "\" Or Trim(p_strPath) = "/" Then
                SendInfo("Illegal Dir: '" & p_strPath & "'")
                Return False
            End If

            Dim objFolder As New DirectoryInfo(p_strPath)
            ' A folder that is not read-only always falls through to deletion, even when
            ' KeepReadOnly is set.
            If p_blnKeepReadOnly AndAlso (objFolder.Attributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                If Not m_blnHideSkipped Then
                    SendInfo("Folder " & p_strPath & " read only", Color.Blue)
                End If
                Return False
            Else

                If Not m_blnTestMode Then
                    If (objFolder.Attributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                        ' The read-only bit is cleared before deleting, because Delete fails on a
                        ' read-only folder.
                        objFolder.Attributes = objFolder.Attributes And (Not IO.FileAttributes.ReadOnly)
                    End If
                    objFolder.Delete()
                End If

                If m_blnTestMode Then
                    SendInfo("Folder " & p_strPath & " (not)deleted")
                Else
                    SendInfo("Folder " & p_strPath & " deleted")
                End If

                Return True
            End If
        Catch ex As Exception

            Dim strText As String = String.Format("{0}.{1}: {2}", _
                 Me.GetType().FullName, _
                 System.Reflection.MethodInfo.GetCurrentMethod().Name, _
                 ex.Message)

            SendInfo("Failed to delete folder " & p_strPath, Color.Red)
            Return False
        End Try
    End Function

#Region " SchedulerTask Notes "

    Private Sub SendInfo(ByVal strText As String)
        Try
            SendInfo(strText, Color.Black)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Every log line goes out through this event. The Try stops an exception thrown by a handler
    ''' from aborting the file operation that was logging.
    ''' </summary>
    Private Sub SendInfo(ByVal strText As String, ByVal Color As Color)
        Try
            RaiseEvent FileTreeChange(strText, Color)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A call with "" clears the status text. Each public entry method makes that call when it
    ''' finishes.
    ''' </summary>
    Private Sub SendUpdateStatusBar(ByVal strText As String)
        Try
            RaiseEvent UpdateStatusBar(strText)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Carries a log line together with a colour. The code uses black for normal steps, blue for
    ''' skips, green for saved files and red for failures.
    ''' </summary>
    Public Event FileTreeChange(ByVal strText As String, ByVal Color As Color)
    Public Event UpdateStatusBar(ByVal strText As String)
    Public Event FolderDeleted(ByVal p_strFolder As String)
    ''' <summary>
    ''' In test mode the name carries a " (not)deleted" suffix, and the size is the length of the
    ''' file that would have been removed.
    ''' </summary>
    Public Event FileDeleted(ByVal p_strFile As String, ByVal p_lngSize As Long)
    Public Event FileSkipped(ByVal p_strFile As String, ByVal p_lngSize As Long)
    Public Event FileNotDeleted(ByVal p_strFile As String, ByVal p_lngSize As Long)
    Public Event FolderCreated()
    Public Event FileCopied(ByVal p_lngSize As Long)
#End Region

End Class
End Namespace
