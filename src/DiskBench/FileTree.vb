' Copies or updates a directory tree from SourceDir into DestinationDir, deletes files older than
' a given number of days, and removes folders that hold no files, reporting progress only through
' events. Each public operation prints a header, hands off to a recursive private worker, then
' clears the status bar; the workers check subfolders before files and keep going after individual
' failures, collecting a single success flag. Copying consults the shared extension skip list, and
' test mode either refuses the copy work outright or is passed down so that deletions are only
' reported. All text output goes through SendInfo, which raises FileTreeChange with a colour.
#Region "Imports"
Imports System.IO
#End Region

Namespace DiskBench
Friend Class FileTree

#Region "Members"
    Public SourceDir As String
    Public DestinationDir As String
    ''' <summary>
    ''' When True, success messages for created folders and copied files are suppressed; deletion
    ''' messages are still sent.
    ''' </summary>
    Public OnlyLogErrors As Boolean = False
    ''' <summary>
    ''' Used only by pUpdateFile: an existing destination file is then left alone even if the source
    ''' is newer.
    ''' </summary>
    Public DontReplaceExistingFiles As Boolean = False

    ''' <summary>
    ''' Set once by the constructor; copy and update paths return False in this mode, and delete
    ''' paths only report what they would remove.
    ''' </summary>
    Private m_blnTestMode As Boolean = False
    Private m_SU As StringUtilities
    Private m_FU As FileUtilities
    ''' <summary>
    ''' Skip list of upper-cased extensions, each stored with itself as its key so lookup by key
    ''' doubles as the membership test.
    ''' </summary>
    Private m_colExt As New Collection
#End Region

#Region "Events"
    Public Event UpdateStatusBar(ByVal strText As String)
    Public Event FileCopied(ByVal p_lngSize As Long)
    Public Event FolderCreated()
    Public Event FileDeleted(ByVal p_strFile As String, ByVal p_lngSize As Long)
    Public Event FolderDeleted(ByVal p_strFolder As String)
    ''' <summary>
    ''' Color is passed ByRef, but nothing in this class reads it back after raising the event.
    ''' </summary>
    Public Event FileTreeChange(ByVal strText As String, ByRef Color As Color)
#End Region

#Region "'Constructors'"
    ''' <summary>
    ''' Both paths are stored as given; nothing is checked until an operation runs.
    ''' </summary>
    Sub New(ByVal p_strSourceDir As String, ByVal p_strDestinationDir As String, ByVal p_blnTestMode As Boolean)
        SourceDir = p_strSourceDir
        DestinationDir = p_strDestinationDir
        m_blnTestMode = p_blnTestMode
        m_SU = New StringUtilities
        m_FU = New FileUtilities
    End Sub
#End Region

#Region "Public"
    ''' <summary>
    ''' Deletes old files under SourceDir and, unless p_blnKeepFolders is set, the subfolders that
    ''' end up fully emptied; the worker's result is not returned to the caller.
    ''' </summary>
    Public Sub EmptyFolder(ByVal p_lngDaysToKeep As Integer, _
                           ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepFolders As Boolean)
        SendInfo("Delete everything in " & SourceDir & " older than " & CStr(p_lngDaysToKeep) & " days")
        If m_blnTestMode Then SendInfo("...NOT... I'm in test mode!")
        SendInfo(" ")
        pEmptyFolder(SourceDir, p_lngDaysToKeep, p_blnIgnoreLastAccessed, p_blnKeepFolders)
        SendUpdateStatusBar("")
        SendInfo(" ")
    End Sub
    ''' <summary>
    ''' SourceDir is treated here as a single file path rather than a folder.
    ''' </summary>
    Public Sub RemoveOldFile(ByVal lngDaysToKeep As Integer, ByVal p_blnIgnoreLastAccessed As Boolean)
        SendInfo("Deleting " & SourceDir & " if it's older than " & CStr(lngDaysToKeep) & " days")
        If m_blnTestMode Then SendInfo("...NOT... I'm in test mode!")
        SendInfo(" ")
        pRemoveOldFile(SourceDir, lngDaysToKeep, p_blnIgnoreLastAccessed)
        SendUpdateStatusBar("")
        SendInfo(" ")
    End Sub
    ''' <summary>
    ''' Works on the direct subfolders of SourceDir only.
    ''' </summary>
    Public Sub RemoveEmptySubFolders()
        SendInfo("Delete all folders in " & SourceDir & " not containing any files")
        If m_blnTestMode Then SendInfo("...NOT... I'm in test mode!")
        SendInfo(" ")
        pRemoveEmptySubFolders(SourceDir)
        SendUpdateStatusBar("")
        SendInfo(" ")
    End Sub
    ''' <summary>
    ''' Copies only files that are missing from the destination or older there, as decided per file
    ''' by pUpdateFile.
    ''' </summary>
    Public Function UpdateTree() As Boolean
        Try
            SendInfo("Update files in " & DestinationDir & " with files from " & SourceDir)
            ' The Finally block still runs on this early return, so the status bar is cleared and
            ' a blank line is sent.
            If m_blnTestMode Then
                SendInfo("Test mode not implemented!")
                Return False
            End If
            SendInfo(" ")
            ' With no extensions registered, ListExtensionsToSkip returns an unassigned string,
            ' which Trim turns into an empty string, so no Skipping line is printed.
            If Trim(ListExtensionsToSkip()) <> "" Then
                SendInfo("Skipping: " & ListExtensionsToSkip())
                SendInfo(" ")
            End If
            If pUpdateTree(SourceDir, DestinationDir) Then
                SendInfo(" ")
                SendInfo("OK!")
                Return True
            Else
                SendInfo(" ")
                SendInfo("There where some errors!", System.Drawing.Color.Red)
                Return False
            End If
        Catch e As Exception
            ' Err is filled from the caught exception, so its number and description describe e.
            SendInfo(Me.GetType().FullName & ".UpdateTree: " & Err.Number & ": " & Err.Description, System.Drawing.Color.Red)
            Return False
        Finally
            SendUpdateStatusBar("")
            SendInfo(" ")
        End Try
    End Function
    ''' <summary>
    ''' Unlike UpdateTree, every file is copied whether or not it already exists in the destination.
    ''' </summary>
    Public Function CopyTree() As Boolean
        Try
            SendInfo("Copies files from " & SourceDir & " to " & DestinationDir)
            If m_blnTestMode Then
                SendInfo("Test mode not implemented!")
                Return False
            End If
            SendInfo(" ")
            If Trim(ListExtensionsToSkip()) <> "" Then
                SendInfo("Skipping: " & ListExtensionsToSkip())
                SendInfo(" ")
            End If
            If pCopyTree(SourceDir, DestinationDir) Then
                SendInfo(" ")
                SendInfo("OK!")
                Return True
            Else
                SendInfo(" ")
                SendInfo("There where some errors!", System.Drawing.Color.Red)
                Return False
            End If
        Catch e As Exception
            SendInfo(Me.GetType().FullName & ".CopyTree: " & Err.Number & ": " & Err.Description, System.Drawing.Color.Red)
            Return False
        Finally
            SendUpdateStatusBar("")
            SendInfo(" ")
        End Try
    End Function
    ''' <summary>
    ''' A second Add with the same key throws, so registering an extension twice is reported in red
    ''' but leaves the list unchanged.
    ''' </summary>
    Public Sub ExtensionToSkip(ByVal strExtension As String)
        Try
            m_colExt.Add(UCase(strExtension), UCase(strExtension))
        Catch
            SendInfo(Me.GetType().FullName & ".ExtensionToSkip: " & Err.Number & ": " & Err.Description, _
                     System.Drawing.Color.Red)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when the extension is on the skip list; a missing key makes the Collection
    ''' indexer throw, which is turned into False.
    ''' </summary>
    Public Function CheckExtension(ByVal strExtension As String) As Boolean
        Try
            ' The value is not used; the lookup only has to succeed.
            Dim strTemp As String = m_colExt(UCase(strExtension))
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Joins the entries in insertion order, separated by a comma and a space; for example, adding
    ''' TMP and then BAK gives "TMP, BAK".
    ''' </summary>
    Public Function ListExtensionsToSkip() As String
        Dim strList As String

        Try
            Dim I As Integer
            ' The Collection is 1-based, so the first entry is written without a leading
            ' separator.
            For I = 1 To m_colExt.Count
                If I = 1 Then
                    strList = strList & m_colExt(I)
                Else
                    strList = strList & ", " & m_colExt(I)
                End If
            Next I
            Return strList
        Catch
            Return strList
        End Try
    End Function
    ''' <summary>
    ''' Creates a folder together with any missing parents, recursing upward before creating each
    ''' level on the way back down.
    ''' </summary>
    Public Function CreatePath(ByVal p_strPath As String) As Boolean
        Try
            If m_blnTestMode Then
                SendInfo("TestMode not implemented in CreatePath!")
                Return False
            End If

            If p_strPath = "" Then Return False
            ' A bare drive such as "C:" ends the upward recursion, since there is nothing to
            ' create above it.
            If Len(p_strPath) = 2 And Right(p_strPath, 1) = ":" Then
                Return False
            End If
            p_strPath = m_SU.RemovePathEnding(p_strPath)
            Dim dirInfo As New DirectoryInfo(p_strPath)
            If Not dirInfo.Exists Then
                ' The parent is created before this folder; its result is ignored, and if it
                ' failed, dirInfo.Create below throws and ends in the Catch.
                CreatePath(m_SU.ExtractPath(p_strPath))
                dirInfo.Create()
                RaiseEvent FolderCreated()
                If (Not OnlyLogErrors) Then
                    SendInfo("Folder " & p_strPath & " created")
                End If
            End If
            Return True
        Catch
                SendInfo("Failed to create folder " & p_strPath, System.Drawing.Color.Red)
                Return False
        End Try
    End Function
#End Region

#Region "Private"
    ''' <summary>
    ''' Mirrors one level of the source into the destination, recursing into each subfolder before
    ''' handling that level's files.
    ''' </summary>
    Private Function pUpdateTree(ByVal p_strSPath As String, ByVal p_strDPath As String) As Boolean
        Dim blnResult As Boolean = True
        Dim dirSInfo As DirectoryInfo
        Dim dirDInfo As DirectoryInfo
        Dim dirSub As DirectoryInfo
        Dim dirArr() As DirectoryInfo
        Dim fileI As FileInfo
        Dim fileArr() As FileInfo
        Try
            If m_blnTestMode Then
                SendInfo("TestMode not implemented in pUpdateTree!")
                Return False
            End If

            If p_strSPath = "" Then
                SendInfo("No Source path!", System.Drawing.Color.Red)
                Return False
            End If
            If p_strDPath = "" Then
                SendInfo("No Destination path!", System.Drawing.Color.Red)
                Return False
            End If

            dirSInfo = New DirectoryInfo(p_strSPath)
            If dirSInfo.Exists Then
                ' Refuses a destination that lies inside the source; without this check the walk
                ' would find the copies it had just made and keep descending into them.
                If m_SU.StartsWith(m_SU.CheckPathEnding(p_strDPath), m_SU.CheckPathEnding(p_strSPath)) Then
                    SendInfo(p_strDPath & " starts with " & p_strSPath & ", skipping...", System.Drawing.Color.Red)
                    Return False
                End If
                dirDInfo = New DirectoryInfo(p_strDPath)
                ' The CreatePath result is not checked; if the folder is still missing, the later
                ' file copies fail and are reported individually.
                If Not dirDInfo.Exists Then CreatePath(p_strDPath)

                dirArr = dirSInfo.GetDirectories
                For Each dirSub In dirArr
                    ' Each DoEvents lets the UI repaint and handle input during long walks, so any
                    ' handler it runs must not start a second walk on this object.
                    System.Windows.Forms.Application.DoEvents()
                    ' A failed subfolder only clears blnResult, so the remaining subfolders and
                    ' files are still processed.
                    If Not pUpdateTree(dirSub.FullName, m_SU.CheckPathEnding(p_strDPath) & dirSub.Name) Then
                        blnResult = False
                    End If
                Next
                SendUpdateStatusBar(p_strSPath)
                System.Windows.Forms.Application.DoEvents()
                fileArr = dirSInfo.GetFiles
                For Each fileI In fileArr
                    System.Windows.Forms.Application.DoEvents()
                    'Process file names.
                    If Not pUpdateFile(fileI.FullName, m_SU.CheckPathEnding(p_strDPath) & fileI.Name) Then
                        blnResult = False
                    End If
                Next
            Else
                ' A source path that is not an existing directory is handled as a single file
                ' copied to p_strDPath.
                If Not pUpdateFile(p_strSPath, p_strDPath) Then blnResult = False
            End If
            Return blnResult
        Catch
            SendInfo(Me.GetType().FullName & ".pUpdateTree: " _
                & Err.Number & ": " & Err.Description, System.Drawing.Color.Red)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Same walk as pUpdateTree, except that each file goes straight to pCopyFile with no extension
    ''' or date check.
    ''' </summary>
    Private Function pCopyTree(ByVal p_strSPath As String, ByVal p_strDPath As String) As Boolean
        Dim blnResult As Boolean = True
        Dim dirSInfo As DirectoryInfo
        Dim dirDInfo As DirectoryInfo
        Dim dirSub As DirectoryInfo
        Dim dirArr() As DirectoryInfo
        Dim fileI As FileInfo
        Dim fileArr() As FileInfo
        Try
            If m_blnTestMode Then
                SendInfo("TestMode not implemented in pCopyTree!")
                Return False
            End If

            If p_strSPath = "" Then
                SendInfo("No Source path!", System.Drawing.Color.Red)
                Return False
            End If
            If p_strDPath = "" Then
                SendInfo("No Destination path!", System.Drawing.Color.Red)
                Return False
            End If

            dirSInfo = New DirectoryInfo(p_strSPath)
            If dirSInfo.Exists Then
                ' Both paths are passed through CheckPathEnding before the prefix test, so the
                ' source and destination are compared in the same form.
                If m_SU.StartsWith(m_SU.CheckPathEnding(p_strDPath), m_SU.CheckPathEnding(p_strSPath)) Then
                    SendInfo(p_strDPath & " starts with " & p_strSPath & ", skipping...", System.Drawing.Color.Red)
                    Return False
                End If
                dirDInfo = New DirectoryInfo(p_strDPath)
                If Not dirDInfo.Exists Then CreatePath(p_strDPath)

                dirArr = dirSInfo.GetDirectories
                For Each dirSub In dirArr
                    System.Windows.Forms.Application.DoEvents()
                    If Not pCopyTree(dirSub.FullName, m_SU.CheckPathEnding(p_strDPath) & dirSub.Name) Then
                        blnResult = False
                    End If
                Next
                SendUpdateStatusBar(p_strSPath)
                System.Windows.Forms.Application.DoEvents()
                fileArr = dirSInfo.GetFiles
                For Each fileI In fileArr
                    System.Windows.Forms.Application.DoEvents()
                    'Process file names.
                    If Not pCopyFile(fileI.FullName, m_SU.CheckPathEnding(p_strDPath) & fileI.Name) Then
                        blnResult = False
                    End If
                Next
            Else
                ' A non-directory source is copied as one file without any existence check here; a
                ' missing file fails inside pCopyFile.
                If Not pCopyFile(p_strSPath, p_strDPath) Then blnResult = False
            End If
            Return blnResult
        Catch
            SendInfo(Me.GetType().FullName & ".pCopyTree: " _
                & Err.Number & ": " & Err.Description, System.Drawing.Color.Red)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Decides whether one file needs copying; skipped extensions and files that need no copy both
    ''' count as success.
    ''' </summary>
    Private Function pUpdateFile(ByVal p_strSFile As String, ByVal p_strDFile As String) As Boolean
        Dim fileDInfo As FileInfo
        Dim blnResult As Boolean = True
        Try
            If m_blnTestMode Then
                SendInfo("TestMode not implemented in pUpdateFile!")
                Return False
            End If

            If Not CheckExtension(m_SU.ExtractExtension(p_strSFile)) Then
                fileDInfo = New FileInfo(p_strDFile)
                If fileDInfo.Exists Then
                    If Not DontReplaceExistingFiles Then
                        ' Only a strictly newer source replaces the destination; equal
                        ' modification dates leave the file alone.
                        If m_FU.GetFileModDate(p_strSFile) > m_FU.GetFileModDate(p_strDFile) Then
                            blnResult = pCopyFile(p_strSFile, p_strDFile)
                        End If
                    End If
                Else
                    blnResult = pCopyFile(p_strSFile, p_strDFile)
                End If
            End If
            Return blnResult
        Catch
            SendInfo("Failed to update file " & m_SU.ExtractFilename(p_strSFile) _
                     & " from " & m_SU.ExtractPath(p_strSFile) _
                     & " to " & m_SU.ExtractPath(p_strDFile), System.Drawing.Color.Red)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Copies one file through FileUtilities and raises FileCopied with its size so listeners can
    ''' keep running totals.
    ''' </summary>
    Private Function pCopyFile(ByVal p_strSFile As String, ByVal p_strDFile As String) As Boolean
        Dim fileInfoS As FileInfo
        Dim lngFileSize As Long
        Try
            If m_blnTestMode Then
                SendInfo("TestMode not implemented in pCopyFile!")
                Return False
            End If

            fileInfoS = New FileInfo(p_strSFile)
            ' The size is read before the copy; a missing source makes this line throw, which ends
            ' in the Catch message below.
            lngFileSize = fileInfoS.Length
            If m_FU.CopyFile(p_strSFile, p_strDFile) Then
                If Not OnlyLogErrors Then
                    SendInfo("File " & m_SU.ExtractFilename(p_strSFile) _
                             & " copied from " & m_SU.ExtractPath(p_strSFile) _
                             & " to " & m_SU.ExtractPath(p_strDFile), System.Drawing.Color.Black)
                End If
                RaiseEvent FileCopied(lngFileSize)
                Return True
            Else
                SendInfo("Failed to copy file " & m_SU.ExtractFilename(p_strSFile) _
                    & " from " & m_SU.ExtractPath(p_strSFile) _
                    & " to " & m_SU.ExtractPath(p_strDFile), System.Drawing.Color.Red)
                Return False
            End If
        Catch
            SendInfo("Failed to copy file " & m_SU.ExtractFilename(p_strSFile) _
                & " from " & m_SU.ExtractPath(p_strSFile) _
                & " to " & m_SU.ExtractPath(p_strDFile), System.Drawing.Color.Red)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when every file and subfolder under p_strPath was removed, which is what
    ''' allows the caller to delete this folder itself.
    ''' </summary>
    Private Function pEmptyFolder(ByVal p_strPath As String, ByVal p_lngDaysToKeep As Integer, _
                                  ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepFolders As Boolean) As Boolean
        ' Records which phase was running so the "not found" messages in the Catch can name it.
        Dim errLoc As String
        Dim blnResult As Boolean = True
        Dim dirInfo As DirectoryInfo
        Dim dirArr() As DirectoryInfo
        Dim fileI As FileInfo
        Dim fileArr() As FileInfo
        Dim strName As String
        Dim lngFileSize As Long
        Dim strExtraInfo As String
        Try
            ' A blank path or a lone separator is rejected before any directory is listed.
            If Trim(p_strPath) = "" Or Trim(p_strPath) = "\" Or Trim(p_strPath) = "/" Then
                SendInfo("Illegal Dir: '" & p_strPath & "'")
                Return False
            End If
            dirInfo = New DirectoryInfo(p_strPath)
            If dirInfo.Exists Then
                errLoc = "Process folders"
                dirArr = dirInfo.GetDirectories
                For Each dirSub As DirectoryInfo In dirArr
                    System.Windows.Forms.Application.DoEvents()
                    ' Subfolders are emptied depth first, so by the time a subfolder is deleted it
                    ' should hold nothing; one kept file anywhere below makes every folder above
                    ' it survive.
                    If pEmptyFolder(dirSub.FullName, p_lngDaysToKeep, p_blnIgnoreLastAccessed, p_blnKeepFolders) Then
                        If Not p_blnKeepFolders Then
                            ' In test mode DeleteFolder returns True without deleting, so
                            ' FolderDeleted is raised for folders that still exist.
                            If DeleteFolder(dirSub.FullName) Then
                                RaiseEvent FolderDeleted(dirSub.FullName)
                            End If
                        End If
                    Else
                        blnResult = False
                        SendInfo("Folder " & dirSub.FullName & " skipped", System.Drawing.Color.Blue)
                    End If
                Next
                errLoc = "Process files"
                SendUpdateStatusBar(p_strPath)
                System.Windows.Forms.Application.DoEvents()
                fileArr = dirInfo.GetFiles
                For Each fileI In fileArr
                    System.Windows.Forms.Application.DoEvents()
                    strName = fileI.FullName
                    ' The length is taken before the delete attempt because the file may be gone
                    ' afterwards.
                    lngFileSize = fileI.Length
                    ' DeleteOldFile gets the test-mode flag, so in test mode True means the file
                    ' would have been deleted.
                    If m_FU.DeleteOldFile(strName, p_lngDaysToKeep, p_blnIgnoreLastAccessed, m_blnTestMode) Then
                        If m_blnTestMode Then
                            SendInfo("File " & strName & " (not)deleted")
                            RaiseEvent FileDeleted(strName & " (not)deleted", lngFileSize)
                        Else
                            SendInfo("File " & strName & " deleted")
                            RaiseEvent FileDeleted(strName, lngFileSize)
                        End If
                    Else
                        ' Any kept file, whether skipped by age or failing to delete, makes this
                        ' folder non-empty and stops its parent from deleting it.
                        blnResult = False
                        If m_FU.LastErrorNumber = 0 Then    'Skipped because of the parameters
                            If m_FU.Information <> "" Then
                                strExtraInfo = " (" & m_FU.Information & ")"
                            Else
                                strExtraInfo = ""
                            End If
                            SendInfo("File " & strName & " skipped" & strExtraInfo, System.Drawing.Color.Blue)
                        Else
                            If m_FU.LastErrorDescription <> "" Then
                                strExtraInfo = " (" & m_FU.LastErrorDescription & ")"
                            Else
                                strExtraInfo = ""
                            End If
                            SendInfo("File " & strName & " not deleted" & strExtraInfo, System.Drawing.Color.Red)
                        End If
                    End If
                Next
            Else
                ' A missing folder is only reported; blnResult stays True.
                SendInfo("Folder " & p_strPath & " does not exist")
            End If
            Return blnResult
        Catch
            ' 53, 70 and 76 are the Visual Basic error numbers for file not found, permission
            ' denied and path not found, as the messages state; any other error is shown with its
            ' number and description.
            Select Case Err.Number
                Case 53
                    SendInfo("File not found (" & p_strPath & ") (" & errLoc & ")", System.Drawing.Color.Red)
                Case 70
                    SendInfo("Permission denied (" & p_strPath & ")", System.Drawing.Color.Red)
                Case 76
                    SendInfo("Path not found (" & p_strPath & ") (" & errLoc & ")", System.Drawing.Color.Red)
                Case Else
                    SendInfo(Me.GetType().FullName & ".pEmptyFolder: " _
                             & Err.Number & ": " & Err.Description, System.Drawing.Color.Red)
            End Select
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Checks one level only: each direct subfolder with no files of its own is passed to
    ''' DeleteFolder.
    ''' </summary>
    Private Function pRemoveEmptySubFolders(ByVal p_strPath As String) As Boolean
        Dim blnResult As Boolean = True
        Dim dirInfo As DirectoryInfo
        Dim dirArr() As DirectoryInfo
        Try
            If Trim(p_strPath) = "" Or Trim(p_strPath) = "\" Or Trim(p_strPath) = "/" Then
                SendInfo("Illegal Dir: '" & p_strPath & "'")
                Return False
            End If
            dirInfo = New DirectoryInfo(p_strPath)
            If dirInfo.Exists Then
                dirArr = dirInfo.GetDirectories
                For Each dirSub As DirectoryInfo In dirArr
                    System.Windows.Forms.Application.DoEvents()
                    ' Only files are counted; a subfolder that holds only further subfolders is
                    ' still handed to DeleteFolder, where the non-recursive Delete throws and the
                    ' failure is logged.
                    If dirSub.GetFiles.Length = 0 Then
                        ' The result is ignored, so a failed delete does not clear blnResult.
                        DeleteFolder(dirSub.FullName)
                    Else
                        ' A subfolder that still holds files makes the whole pass return False.
                        blnResult = False
                        SendInfo("Folder " & dirSub.FullName & " skipped", System.Drawing.Color.Blue)
                    End If
                Next
            Else
                SendInfo("Folder " & p_strPath & " does not exist")
            End If
            Return blnResult
        Catch
            If Err.Number = 70 Then
                SendInfo("Permission denied (" & p_strPath & ")", System.Drawing.Color.Red)
            Else
                SendInfo(Me.GetType().FullName & ".pRemoveEmptySubFolders: " _
                         & Err.Number & ": " & Err.Description, System.Drawing.Color.Red)
            End If
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Deletes one file if DeleteOldFile judges it old enough under the given days and access-date
    ''' setting.
    ''' </summary>
    Private Function pRemoveOldFile(ByVal p_strFileName As String, ByVal p_lngDaysToKeep As Integer, ByVal p_blnIgnoreLastAccessed As Boolean) As Boolean
        Dim blnResult As Boolean = True
        Dim fInfo As FileInfo
        Try
            If Trim(p_strFileName) = "" Or Trim(p_strFileName) = "\" Or Trim(p_strFileName) = "/" Then
                SendInfo("Illegal File: '" & p_strFileName & "'")
                Return False
            End If
            fInfo = New FileInfo(p_strFileName)
            If fInfo.Exists Then
                If m_FU.DeleteOldFile(p_strFileName, p_lngDaysToKeep, p_blnIgnoreLastAccessed, m_blnTestMode) Then
                    If m_blnTestMode Then
                        SendInfo("File " & p_strFileName & " (not)deleted")
                    Else
                        SendInfo("File " & p_strFileName & " deleted")
                    End If
                Else
                    blnResult = False
                    ' Unlike pEmptyFolder, no distinction is made here between a file skipped by
                    ' age and a failed delete.
                    SendInfo("File " & p_strFileName & " not deleted")
                End If
            Else
                SendInfo("File " & p_strFileName & " does not exist")
            End If
            Return blnResult
        Catch
            SendInfo(Me.GetType().FullName & ".pRemoveOldFile: " _
                     & Err.Number & ": " & Err.Description, System.Drawing.Color.Red)
            Return False
        End Try
    End Function
#End Region

#Region "Public"
    ''' <summary>
    ''' Deletes a single folder non-recursively; it is public, so callers outside the walk use the
    ''' same guard against blank and bare-separator paths.
    ''' </summary>
    Public Function DeleteFolder(ByVal p_strPath As String) As Boolean
        Try
            If Trim(p_strPath) = "" Or Trim(p_strPath) = "\" Or Trim(p_strPath) = "/" Then
                SendInfo("Illegal Dir: '" & p_strPath & "'")
                Return False
            End If
            Dim dirInfo As DirectoryInfo = New DirectoryInfo(p_strPath)
            If Not m_blnTestMode Then
                ' The read-only flag is cleared first so that it does not block Delete.
                If (dirInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    dirInfo.Attributes = dirInfo.Attributes And Not FileAttributes.ReadOnly
                End If
                ' Delete without arguments removes an empty directory only; a folder with contents
                ' throws and ends in the Catch.
                dirInfo.Delete()
            End If
            ' In test mode nothing is touched, yet the method still logs and returns True so
            ' callers act as if the folder were gone.
            If m_blnTestMode Then
                SendInfo("Folder " & p_strPath & " (not)deleted")
            Else
                SendInfo("Folder " & p_strPath & " deleted")
            End If
            Return True
        Catch
            SendInfo("Failed to delete folder " & p_strPath, System.Drawing.Color.Red)
            Return False
        End Try
    End Function
#End Region

#Region "SendInfo"
    ''' <summary>
    ''' Plain messages default to black; errors pass red and skips pass blue through the overload
    ''' below.
    ''' </summary>
    Private Sub SendInfo(ByVal strText As String)
        SendInfo(strText, System.Drawing.Color.Black)
    End Sub
    Private Sub SendInfo(ByVal strText As String, ByVal Color As Drawing.Color)
        RaiseEvent FileTreeChange(strText, Color)
    End Sub
    ''' <summary>
    ''' An empty string clears the status bar at the end of each public operation; during walks it
    ''' shows the folder currently being processed.
    ''' </summary>
    Private Sub SendUpdateStatusBar(ByVal strText As String)
        RaiseEvent UpdateStatusBar(strText)
    End Sub
#End Region

End Class
End Namespace
