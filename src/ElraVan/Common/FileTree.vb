Option Explicit On
Option Strict Off

Imports System
Imports System.IO
Imports System.Text
Imports System.ComponentModel

' Purpose:		File-system functions
'
' Created		2001-10-11
' Modified		2003-09-28
Namespace ElraVan.Common
   ''' <summary>
   ''' Deletes old files and empty folders under SourceDir, and copies or updates SourceDir into
   ''' DestinationDir. All progress and errors go out through events as coloured text.
   ''' </summary>
   Friend Class FileTree

#Region "Declarations"

      Public SourceDir As String
      Public DestinationDir As String
      ''' <summary>
      ''' Hides only the messages for copied files and created folders. Deletion messages are always
      ''' sent.
      ''' </summary>
      Public OnlyLogErrors As Boolean = False
      ''' <summary>
      ''' Read only by pUpdateFile; CopyTree copies whether or not a file exists.
      ''' </summary>
      Public DontReplaceExistingFiles As Boolean = False

      ''' <summary>
      ''' Deletions only report what they would do, while copy, update and CreatePath refuse to run.
      ''' </summary>
      Private m_blnTestMode As Boolean = False
      ''' <summary>
      ''' Hides only the blue "skipped" and "read only" messages. Green "saved" and red error
      ''' messages are still shown.
      ''' </summary>
      Private m_blnHideSkipped As Boolean = False

      Private m_FU As FileUtilities
      ''' <summary>
      ''' Keyed by the upper-case extension, so lookups through CheckExtension ignore case.
      ''' </summary>
      Private m_colExt As New Collection

#End Region

#Region "Constructors"

      ''' <summary>
      ''' Test mode and hiding of skipped items are fixed for the lifetime of the object.
      ''' </summary>
      Public Sub New(ByVal p_strSourceDir As String, ByVal p_strDestinationDir As String, ByVal p_blnTestMode As Boolean, ByVal p_blnHideSkipped As Boolean)
         SourceDir = p_strSourceDir
         DestinationDir = p_strDestinationDir
         m_blnTestMode = p_blnTestMode
         m_blnHideSkipped = p_blnHideSkipped
         m_FU = New FileUtilities
         End Sub

#End Region

#Region "Events"

      Public Event FileTreeChange(ByVal strText As String, ByVal Color As System.Drawing.Color)
      Public Event UpdateStatusBar(ByVal strText As String)
      Public Event FolderDeleted(ByVal p_strFolder As String)
      ''' <summary>
      ''' In test mode the path argument carries an added " (not)deleted" text, so it is not a plain
      ''' path.
      ''' </summary>
      Public Event FileDeleted(ByVal p_strFile As String, ByVal p_lngSize As Long)
      Public Event FileSkipped(ByVal p_strFile As String, ByVal p_lngSize As Long)
      Public Event FileNotDeleted(ByVal p_strFile As String, ByVal p_lngSize As Long)
      Public Event FolderCreated()
      Public Event FileCopied(ByVal p_lngSize As Long)

#End Region

#Region "Public Methods"

      Public Sub EmptyFolder(ByVal p_intDaysToKeep As Integer, _
            ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepFolders As Boolean, _
            ByVal p_blnRecurseSubdirectories As Boolean, ByVal p_blnKeepReadOnly As Boolean)
         ' A keep count of 0 means no file is kept just for being among the newest.
         EmptyFolder(String.Empty, p_intDaysToKeep, 0, p_blnIgnoreLastAccessed, p_blnKeepFolders, p_blnRecurseSubdirectories, p_blnKeepReadOnly)
         End Sub

      Public Sub EmptyFolder(ByVal p_strFileMask As String, ByVal p_intDaysToKeep As Integer, _
            ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepFolders As Boolean, _
            ByVal p_blnRecurseSubdirectories As Boolean, ByVal p_blnKeepReadOnly As Boolean)
         EmptyFolder(p_strFileMask, p_intDaysToKeep, 0, p_blnIgnoreLastAccessed, p_blnKeepFolders, p_blnRecurseSubdirectories, p_blnKeepReadOnly)
         End Sub

      ''' <summary>
      ''' Deletes all files older than X days in this folder
      ''' </summary>
      ''' <param name="p_strFileMask"></param>
      ''' <param name="p_intDaysToKeep"></param>
      ''' <param name="p_blnIgnoreLastAccessed"></param>
      ''' <param name="p_blnKeepFolders"></param>
      ''' <remarks></remarks>
      Public Sub EmptyFolder(ByVal p_strFileMask As String, ByVal p_intDaysToKeep As Integer, _
            ByVal p_intFilesToKeep As Integer, ByVal p_blnIgnoreLastAccessed As Boolean, _
            ByVal p_blnKeepFolders As Boolean, ByVal p_blnRecurseSubdirectories As Boolean, _
            ByVal p_blnKeepReadOnly As Boolean)
         SendInfo(String.Format("Delete everything in {0} older than {1} days", SourceDir, p_intDaysToKeep))
         If m_blnTestMode Then
            SendInfo("...NOT... I'm in test mode!")
            End If
         SendInfo(" ")
         ' The result is not used, and SourceDir itself is never deleted; only its subfolders can
         ' be.
         pEmptyFolder(SourceDir, p_strFileMask, p_intDaysToKeep, p_intFilesToKeep, p_blnIgnoreLastAccessed, p_blnKeepFolders, p_blnRecurseSubdirectories, p_blnKeepReadOnly)
         SendUpdateStatusBar(String.Empty)
         SendInfo(" ")
         End Sub

      Public Sub RemoveOldFile(ByVal p_intDaysToKeep As Integer, _
            ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepReadOnly As Boolean)
         RemoveOldFile(String.Empty, p_intDaysToKeep, p_blnIgnoreLastAccessed, p_blnKeepReadOnly)
         End Sub

      Public Sub RemoveOldFile(ByVal p_strFileMask As String, ByVal p_intDaysToKeep As Integer, _
            ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepReadOnly As Boolean)
         SendInfo(String.Format("Deleting {0} if it's older than {1} days", SourceDir, p_intDaysToKeep))
         If m_blnTestMode Then
            SendInfo("...NOT... I'm in test mode!")
            End If
         SendInfo(" ")
         ' SourceDir is treated here as the path of a single file.
         pRemoveOldFile(SourceDir, p_strFileMask, p_intDaysToKeep, p_blnIgnoreLastAccessed, p_blnKeepReadOnly)
         SendUpdateStatusBar(String.Empty)
         SendInfo(" ")
         End Sub

      ''' <summary>
      ''' Delete all folders not containing any files
      ''' </summary>
      ''' <remarks></remarks>
      Public Sub RemoveEmptySubFolders(ByVal p_blnKeepReadOnly As Boolean)
         SendInfo(String.Format("Delete all folders in {0} not containing any files", SourceDir))
         If m_blnTestMode Then
            SendInfo("...NOT... I'm in test mode!")
            End If
         SendInfo(" ")
         ' The result is not used; only direct subfolders of SourceDir are considered.
         pRemoveEmptySubFolders(SourceDir, p_blnKeepReadOnly)
         SendUpdateStatusBar(String.Empty)
         SendInfo(" ")
         End Sub

      Public Function UpdateTree() As Boolean
         Try
            SendInfo(String.Format("Update files in {0} with files from {1}", DestinationDir, SourceDir))
            If m_blnTestMode Then
               SendInfo("Test mode not implemented!")
               ' Exit Function inside Try still runs the Finally block, so the status bar is
               ' cleared and a blank line is sent here as well.
               UpdateTree = False
               Exit Function
               End If
            SendInfo(" ")
            If Not (Trim$(ListExtensionsToSkip()) = "") Then
               SendInfo(String.Format("Skipping: {0}", ListExtensionsToSkip))
               SendInfo(" ")
               End If
            If pUpdateTree(SourceDir, DestinationDir) Then
               SendInfo(" ")
               SendInfo("OK!")
               UpdateTree = True
            Else
               SendInfo(" ")
               SendInfo("There where some errors!", Drawing.Color.Red)
               UpdateTree = False
               End If
         Catch e As Exception
            SendInfo(String.Format("{0}.{1}: {2}", Me.GetType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message), Drawing.Color.Red)
            UpdateTree = False
         Finally
            SendUpdateStatusBar(String.Empty)
            SendInfo(" ")
            End Try
         End Function

      Public Function CopyTree() As Boolean
         Try
            SendInfo(String.Format("Copies files from {0} to {1}", SourceDir, DestinationDir))
            If m_blnTestMode Then
               SendInfo("Test mode not implemented!")
               ' Copying has no test mode; False is returned before any folder is read.
               CopyTree = False
               Exit Function
               End If
            SendInfo(" ")
            If Not (Trim$(ListExtensionsToSkip()) = "") Then
               SendInfo(String.Format("Skipping: {0}", ListExtensionsToSkip))
               SendInfo(" ")
               End If
            If pCopyTree(SourceDir, DestinationDir) Then
               SendInfo(" ")
               SendInfo("OK!")
               CopyTree = True
            Else
               SendInfo(" ")
               SendInfo("There where some errors!", Drawing.Color.Red)
               CopyTree = False
               End If
         Catch e As Exception
            SendInfo(String.Format("{0}.{1}: {2}", Me.GetType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message), Drawing.Color.Red)
            CopyTree = False
         Finally
            SendUpdateStatusBar(String.Empty)
            SendInfo(" ")
            End Try
         End Function

      Public Sub ExtensionToSkip(ByVal strExtension As String)
         Try
            ' The upper-case extension is both the value and the key. A duplicate key throws, is
            ' reported in red, and the first entry stays. Extensions must be given in the same
            ' form that StringUtilities.ExtractExtension returns.
            m_colExt.Add(UCase(strExtension), UCase(strExtension))
         Catch e As Exception
            Dim strMsg As String = String.Format("{0}.{1}: {2}", Me.GetType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message)
            SendInfo(strMsg, Drawing.Color.Red)
            End Try
         End Sub

      Public Function CheckExtension(ByVal strExtension As String) As Boolean
         Try
            ' Any exception, such as one from a Nothing key, counts as "not skipped".
            CheckExtension = m_colExt.Contains(UCase(strExtension))
         Catch e As Exception
            CheckExtension = False
            End Try
         End Function

      Public Function ListExtensionsToSkip() As String
         Dim sb As New StringBuilder
         Dim i As Integer

         Try
            With m_colExt
               ' The Collection is 1-based. Two entries ".TMP" and ".BAK" give ".TMP, .BAK".
               For i = 1 To .Count
                  If i = 1 Then
                     sb.Append(CType(.Item(i), String))
                  Else
                     sb.Append(", ")
                     sb.Append(CType(.Item(i), String))
                     End If
               Next
            End With
            Return sb.ToString

         Catch e As Exception
            ' Whatever was joined before an error is still returned.
            Return sb.ToString
            End Try
         End Function

#End Region

#Region "Private Methods"

      '		This function will syncronize the two folder trees
      ' Source folder will be updated to the destination folder.
      ' All files in the destination folder, that has a older ModDate
      ' than the Source file will be updated.
      ' All folders in the Destination will be updated as subfolder to the Source.
      Private Function pUpdateTree(ByVal p_strSPath As String, ByVal p_strDPath As String) As Boolean
         ' Purpose:			It'll check all scr-folders and syncronize them with the destination folders.
         '						All folders in the destination folder will be created if not exist.
         '						All Files in the destination folder will be written over by files from the source folder if file Mod date is older than the source file
         ' Parameters:		p_strSPath, path for the files to syncronize
         '						p_strDPath, path for the destination folder
         ' Created			2001-10-25
         ' Modified			2001-10-26
         ' Returns:			Returns TRUE if a complete tree export to the a folder was seccessfull
         '						else FALSE
         Dim SourceDir As DirectoryInfo
         Dim DestinDir As DirectoryInfo
         Dim SubDir As DirectoryInfo
         Dim SubSourceDirs As DirectoryInfo()
         Dim SourceFile As FileInfo
         Dim SourceFiles As FileInfo()
         Dim Complete As Boolean

         Try
            If m_blnTestMode Then
               SendInfo("TestMode not implemented in pUpdateTree!")
               pUpdateTree = False
               Exit Function
               End If

            Complete = True

            If (p_strSPath = "") Then
               SendInfo("No Source path!", Drawing.Color.Red)
               pUpdateTree = False
               Exit Function
               End If
            If (p_strDPath = "") Then
               SendInfo("No Destination path!", Drawing.Color.Red)
               pUpdateTree = False
               Exit Function
               End If

            ' Get the src-dir
            SendUpdateStatusBar("Get directory info for " & p_strSPath)
            SourceDir = New DirectoryInfo(p_strSPath)
            If (SourceDir.Exists) Then
               ' A destination inside the source would make the walk descend into folders it has
               ' just created. The check is repeated at every level of the recursion.
               If (StringUtilities.StartsWith(StringUtilities.CheckPathEnding(p_strDPath), StringUtilities.CheckPathEnding(p_strSPath)) = True) Then
                  SendInfo(String.Format("{0} starts with {1}, skipping...", p_strDPath, p_strSPath), Drawing.Color.Red)
                  Return False
                  End If

               ' Get the destin-dir
               SendUpdateStatusBar(String.Format("Get directory info for {0}", p_strDPath))
               DestinDir = New DirectoryInfo(p_strDPath)
               ' The destination folder, and any missing ancestors, must exist before files or
               ' subfolders are copied into it.
               If Not (DestinDir.Exists) Then
                  ' Create the directory if and only if it does not already exist.
                  SendUpdateStatusBar(String.Concat("Create path ", p_strDPath))
                  If Not CreatePath(p_strDPath) Then
                     Return False
                     End If
                  End If ' Brack av: If Not (DestinDir.Exists) Then ' Create the directory if and only if it does not already exist.

               ' Update Src SubDirectories
               SubSourceDirs = SourceDir.GetDirectories
               For Each SubDir In SubSourceDirs
                  ' Pending UI messages are processed between items so the form stays responsive
                  ' during long walks. Handlers can therefore run while a walk is in progress.
                  Application.DoEvents()
                  If Not pUpdateTree(SubDir.FullName, _
                     StringUtilities.CheckPathEnding(p_strDPath) & SubDir.Name) Then
                     ' A failed subfolder does not stop the walk; it only makes the overall result
                     ' False.
                     Complete = False
                     End If
               Next

               ' Update Files in Src
               SendUpdateStatusBar(p_strSPath)
               Application.DoEvents()
               SourceFiles = SourceDir.GetFiles
               For Each SourceFile In SourceFiles
                  Application.DoEvents()
                  If Not pUpdateFile(SourceFile.FullName, _
                     StringUtilities.CheckPathEnding(p_strDPath) & SourceFile.Name) Then
                     Complete = False
                     End If
               Next
            Else
               ' The Source file does not exist , will only update one file
               If Not pUpdateFile(p_strSPath, p_strDPath) Then
                  Complete = False
                  End If
               End If ' Brack av: If SourceDir.Exists then
            pUpdateTree = Complete
         Catch e As Exception
            Dim strMsg As String = String.Format("{0}.{1}: {2}", Me.GetType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message)
            SendInfo(strMsg, Drawing.Color.Red)
            pUpdateTree = False
            End Try
         End Function

      Private Function pCopyTree(ByVal p_strSPath As String, ByVal p_strDPath As String) As Boolean
         ' Purpose:       It'll check all scr-folders and syncronize them with the destination folders.
         '						All folders in the destination folder will be created if not exist.
         ' Parameters:    p_strSPath, path for the files to syncronize
         '				p_strDPath, path for the destination folder (root)
         ' Created        2001-10-25
         ' Modified       2001-10-26
         ' Returns:       Returns TRUE if a complete tree export to the a folder was seccessfull
         '                else FALSE
         Dim SourceDir As DirectoryInfo
         Dim DestinDir As DirectoryInfo
         Dim SubDir As DirectoryInfo
         Dim SubSourceDirs As DirectoryInfo()
         Dim SourceFile As FileInfo
         Dim SourceFiles As FileInfo()
         Dim Complete As Boolean

         Try
            If m_blnTestMode Then
               SendInfo("TestMode not implemented in pCopyTree!")
               pCopyTree = False
               Exit Function
               End If

            Complete = True

            If (p_strSPath = "") Then
               SendInfo("No Source path!", Drawing.Color.Red)
               pCopyTree = False
               Exit Function
               End If
            If (p_strDPath = "") Then
               SendInfo("No Destination path!", Drawing.Color.Red)
               pCopyTree = False
               Exit Function
               End If

            ' Get the src-dir
            SendUpdateStatusBar(String.Format("Get directory info for {0}", p_strSPath))
            SourceDir = New DirectoryInfo(p_strSPath)
            If (SourceDir.Exists) Then
               ' Check that upper folder does not start with lower folder,
               ' else we´ll get something like C:\TEMP\MySource is messejing up
               ' when reading files from C:\Temp\MySource\MySource\* (just copyed the SubDir last time) 
               If (StringUtilities.StartsWith(StringUtilities.CheckPathEnding(p_strDPath), StringUtilities.CheckPathEnding(p_strSPath)) = True) Then
                  SendInfo(String.Format("{0} starts with {1}, skipping...", p_strDPath, p_strSPath), Drawing.Color.Red)
                  pCopyTree = False
                  Exit Function
                  End If

               ' Get the dest-dir
               SendUpdateStatusBar(String.Format("Get directory info for {0}", p_strDPath))
               DestinDir = New DirectoryInfo(p_strDPath)
               If Not (DestinDir.Exists) Then
                  ' Create the directory if and only if it does not already exist.
                  SendUpdateStatusBar(String.Format("Create path {0}", p_strDPath))
                  If Not CreatePath(p_strDPath) Then
                     pCopyTree = False
                     Exit Function
                     End If
                  End If ' Brack av: If Not (DestinDir.Exists) then ' Create the directory if and only if it does not already exist.

               ' Update Src SubDirectories
               SubSourceDirs = SourceDir.GetDirectories
               For Each SubDir In SubSourceDirs
                  Application.DoEvents()
                  If Not pCopyTree(SubDir.FullName, StringUtilities.CheckPathEnding(p_strDPath) & SubDir.Name) Then
                     Complete = False
                     End If
               Next

               ' Update Files in Src
               SendUpdateStatusBar(p_strSPath)
               Application.DoEvents()
               SourceFiles = SourceDir.GetFiles
               For Each SourceFile In SourceFiles
                  Application.DoEvents()
                  If Not pCopyFile(SourceFile.FullName, StringUtilities.CheckPathEnding(p_strDPath) & SourceFile.Name) Then
                     Complete = False
                     End If
               Next
            Else
               ' The Source file does not exist , will only copy one file
               If Not pCopyFile(p_strSPath, p_strDPath) Then
                  Complete = False
                  End If
               End If ' Brack av: If SourceDir.Exists then
            pCopyTree = Complete
         Catch e As Exception
            Dim strMsg As String = String.Format("{0}.{1}: {2}", Me.GetType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message)
            SendInfo(strMsg, Drawing.Color.Red)
            pCopyTree = False
            End Try
         End Function

      ''' <summary>
      ''' Returns True when the file was copied, was already up to date or was skipped by extension.
      ''' </summary>
      Private Function pUpdateFile(ByVal p_strSFile As String, ByVal p_strDFile As String) As Boolean
         ' Purpose			If Source file is newer than destination, copy it
         '						This module looks at the length of the file being replaced.
         '						All files should be replaced if they are zero length.
         ' Parameters		p_strSFile, original file
         '						p_strDFile, destination file
         ' Created			2001-10-22
         ' Modified			2006-10-02
         ' Returns			Returns TRUE if complete tree export to the a folder was successfull
         '						else FALSE
         Dim strMsg As String
         Dim DestinationInfo As FileInfo
         Dim Complete As Boolean

         Try
            If m_blnTestMode Then
               SendInfo("TestMode not implemented in pUpdateFile!")
               pUpdateFile = False
               Exit Function
               End If

            Complete = True

            ' A file with a skipped extension is neither copied nor reported, and still counts as
            ' success.
            If Not CheckExtension(StringUtilities.ExtractExtension(p_strSFile)) Then
               DestinationInfo = New FileInfo(p_strDFile)
               If DestinationInfo.Exists Then
                  ' File already exists
                  If Not DontReplaceExistingFiles AndAlso (m_FU.GetFileModDate(p_strSFile) > m_FU.GetFileModDate(p_strDFile)) Then
                     Complete = pCopyFile(p_strSFile, p_strDFile)
                     End If
               Else
                  ' File does not exist
                  Complete = pCopyFile(p_strSFile, p_strDFile)
                  End If
               End If
            pUpdateFile = Complete
         Catch e As Exception
            strMsg = String.Format("{0}.{1}: {2}", Me.GetType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message)
            SendInfo(String.Format("Failed to update file {0} from {1} to {2}", StringUtilities.ExtractFilename(p_strSFile), StringUtilities.ExtractPath(p_strSFile), StringUtilities.ExtractPath(p_strDFile)), Drawing.Color.Red)
            pUpdateFile = False
            End Try
         End Function

      ''' <summary>
      ''' Returns True only when FileUtilities.CopyFile reported success. Any failure is reported in
      ''' red.
      ''' </summary>
      Private Function pCopyFile(ByVal p_strSFile As String, ByVal p_strDFile As String) As Boolean
         ' Purpose					Copy the original
         '								This module looks at the length of the file being replaced.
         '								All files should be replaced if they are zero length.
         ' Parameters				p_strSFile, original file
         '								p_strDFile, destination file
         ' Created					2001-09-25
         ' Modified					2007-01-08
         ' Returns					Returns TRUE if a complete tree export to the a folder was successfull
         '								else FALSE
         Dim SourceInfo As FileInfo
         Dim lngSSize As Long
         Dim strMsg As String

         Try
            If m_blnTestMode Then
               SendInfo("TestMode not implemented in pCopyFile!")
               pCopyFile = False
               Exit Function
               End If

            SourceInfo = New FileInfo(p_strSFile)
            ' The size is read before copying, so FileCopied reports the source length. A missing
            ' source throws here and is reported as a failed copy.
            lngSSize = SourceInfo.Length
            If (m_FU.CopyFile(p_strSFile, p_strDFile)) Then
               If Not (OnlyLogErrors) Then
                  SendInfo(String.Format("File {0} copied from {1} to {2}", StringUtilities.ExtractFilename(p_strSFile), StringUtilities.ExtractPath(p_strSFile), StringUtilities.ExtractPath(p_strDFile)), System.Drawing.Color.Black)
                  End If
               ' This is raised even when OnlyLogErrors hides the message, so handler totals stay
               ' complete.
               RaiseEvent FileCopied(lngSSize)
               pCopyFile = True
            Else
               SendInfo(String.Format("Failed to copy file {0} from {1} to {2}", StringUtilities.ExtractFilename(p_strSFile), StringUtilities.ExtractPath(p_strSFile), StringUtilities.ExtractPath(p_strDFile)), Drawing.Color.Red)
               pCopyFile = False
               End If
         Catch e As Exception
            strMsg = String.Format("{0}.{1}: {2}", Me.GetType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message)
            SendInfo(String.Format("Failed to copy file {0} from {1} to {2}", StringUtilities.ExtractFilename(p_strSFile), StringUtilities.ExtractPath(p_strSFile), StringUtilities.ExtractPath(p_strDFile)), Drawing.Color.Red)
            pCopyFile = False
            End Try
         End Function

      ''' <summary>
      ''' Returns True when the folder exists afterwards, whether or not it had to be created.
      ''' </summary>
      Public Function CreatePath(ByVal p_strPath As String) As Boolean
         ' Purpose           Little fun who will create a folder even if its anywhere down a tree structure
         '                   All folders above must exist, or they must be possible to be created
         '                   This function will call itself as many times as needed
         ' Parameters        p_strPath, path to the folder to be (created if needed)
         ' Returns           Return TRUE if not given path (or a part of the tree) exist
         '                   else FALSE if path or any parts of the tree not exist (tries to create parents)
         ' Created           2001-09-22
         ' Modified          2001-09-22
         Dim NewFolder As DirectoryInfo
         Dim strParent As String
         Dim strMsg As String

         Try
            ' In test mode this returns False without touching the disk. The tree walks never
            ' reach it in test mode because they exit earlier.
            If m_blnTestMode Then
               SendInfo("TestMode not implemented in CreatePath!")
               CreatePath = False
               Exit Function
               End If

            If (p_strPath = "") Then
               CreatePath = False
               Exit Function
               End If
            ' A bare drive such as "C:" is never created or checked and returns False, so a chain
            ' of missing folders cannot be resolved past it.
            If ((Len(p_strPath) = 2) And (Right(p_strPath, 1) = ":")) Then
               ' If it's one of the root impostants then
               ' cancel this function and return false
               CreatePath = False
               Exit Function
               End If
            ' All other paths should be validated
            p_strPath = StringUtilities.RemovePathEnding(p_strPath)
            NewFolder = New DirectoryInfo(p_strPath)
            If Not (NewFolder.Exists) Then
               ' New we know that the folder does not exist
               ' Try to create the parent folder (if needed)
               strParent = StringUtilities.ExtractPath(p_strPath)
               ' An empty parent is reported here, and the recursive call with "" then returns
               ' False.
               If (strParent = "") Then
                  SendInfo(String.Format("{0} does not exist!", p_strPath), Drawing.Color.Red)
                  End If
               ' Missing ancestors are created from the top down by recursion. Creating C:\A\B\C
               ' when only C:\A exists first creates C:\A\B and then C:\A\B\C, and FolderCreated
               ' is raised twice.
               If Not CreatePath(strParent) Then
                  CreatePath = False
                  Exit Function
                  End If
               ' Create this path (if not exist)
               NewFolder.Create()
               RaiseEvent FolderCreated()
               If Not (OnlyLogErrors) Then
                  SendInfo(String.Format("Folder {0} created", p_strPath))
                  End If
               End If
            ' Also True when the folder already existed.
            CreatePath = True
         Catch e As Exception
            strMsg = String.Format("{0}.{1}: {2}", Me.GetType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message)
            SendInfo(String.Format("Failed to create folder {0}", p_strPath), Drawing.Color.Red)
            CreatePath = False
            End Try
         End Function

      ''' <summary>
      ''' Deletes files that FileUtilities.DeleteOldFile accepts, walking subfolders first when
      ''' asked, and keeps the newest p_intFilesToKeep files in every folder.
      ''' </summary>
      Private Function pEmptyFolder(ByVal p_strPath As String, ByVal p_strFileMask As String, _
            ByVal p_intDaysToKeep As Integer, ByVal p_intFilesToKeep As Integer, _
            ByVal p_blnIgnoreLastAccessed As Boolean, ByVal p_blnKeepFolders As Boolean, _
            ByVal p_blnRecurseSubdirectories As Boolean, ByVal p_blnKeepReadOnly As Boolean) As Boolean
         ' Purpose           This function calls itself recursive and removes all files in all dir´s older than p_intDaysToKeep days.
         ' Parameters        p_strPath, path to the folder to start
         ' Returns           True, if not any file are keept on disk (all deleted)
         '                   False, if any file is kept on disk (some one was newer than p_intDaysToKeep)
         ' Created           2001-09-22
         ' Modified          2001-09-22
         Dim FolderInfo As DirectoryInfo
         Dim SubDir As DirectoryInfo
         Dim SubFolders As DirectoryInfo()
         Dim Files As FileInfo()
         Dim File As FileInfo
         Dim strInfo As String = ""
         Dim strTemp As String
         Dim strMsg As String
         Dim lngSize As Long
         Dim strDescription As String
         Dim succcess As Boolean = True 'whether this folder had an error, i.e. whether the program should attempt to delete this folder
         Dim intNotDeleted As Integer

         Try
            ' Empty, "\" and "/" are refused before any folder is read. A lone "\" would name the
            ' root of the current drive.
            If ((Trim(p_strPath) = "") Or (Trim(p_strPath) = "\") Or (Trim(p_strPath) = "/")) Then
               SendInfo(String.Format("Illegal Dir: '{0}'", p_strPath))
               pEmptyFolder = False
               Exit Function
               End If

            ' Get a "class" for the path
            FolderInfo = New DirectoryInfo(p_strPath)

            If (FolderInfo.Exists) Then
               If (p_blnRecurseSubdirectories) Then
                  ' First get all directorys
                  strInfo = "Process folders"
                  SubFolders = FolderInfo.GetDirectories()
                  For Each SubDir In SubFolders
                     Application.DoEvents()
                     'call this PROCEDURE recursively,
                     'i.e. process the subfolders so that they are cleared or deleted (if all files are deleted)
                     ' if the subfolder processing returned ok, i.e. all files deleted
                     ' and lower level subfolders were deleted, then attempt to delete this folder:
                     If pEmptyFolder(SubDir.FullName, p_strFileMask, p_intDaysToKeep, p_intFilesToKeep, p_blnIgnoreLastAccessed, p_blnKeepFolders, p_blnRecurseSubdirectories, p_blnKeepReadOnly) Then
                        ' With p_blnKeepFolders the emptied subfolders stay on disk, but they
                        ' still count as success for the parent.
                        If Not p_blnKeepFolders Then
                           If DeleteFolder(SubDir.FullName, p_blnKeepReadOnly) Then
                              RaiseEvent FolderDeleted(SubDir.FullName)
                              End If
                           End If
                     Else
                        ' One or more files where not deleted from this folder.
                        ' Therefore, the SUCCESS return value is "Fail"
                        succcess = False
                        If Not m_blnHideSkipped Then
                           SendInfo(String.Format("Folder {0} skipped", SubDir.FullName), Drawing.Color.Blue)
                           End If
                        End If
                  Next 'each subdir
                  End If

               ' Then delete all files older than currentDate - p_intDaysToKeep
               strInfo = "Process files"
               SendUpdateStatusBar(p_strPath)
               Application.DoEvents()
               Files = FolderInfo.GetFiles()
               ' The loop below depends on this ascending order, oldest file first, so that the
               ' files left when the counter reaches zero are the newest ones.
               Array.Sort(Files, New FileDateComparer)
               ' Sets how many of the oldest files may be deleted before the rest are kept. With
               ' 10 files and p_intFilesToKeep = 3 this is 7, so the 7 oldest are candidates and
               ' the 3 newest are saved. If p_intFilesToKeep is 0 every file is a candidate, and
               ' if it is 10 or more none are.
               intNotDeleted = Math.Max(Files.Length - p_intFilesToKeep, 0)
               For Each File In Files
                  Application.DoEvents()
                  strTemp = File.FullName
                  lngSize = File.Length
                  If (intNotDeleted = 0) Then
                     'The newest files are kept
                     succcess = False
                     SendInfo(String.Format("File {0} saved", strTemp), Drawing.Color.Green)
                     RaiseEvent FileSkipped(strTemp, lngSize)
                  Else
                     If (m_FU.DeleteOldFile(strTemp, p_strFileMask, p_intDaysToKeep, p_blnIgnoreLastAccessed, m_blnTestMode, p_blnKeepReadOnly)) Then
                        ' The file was deleted, or will be deleted if not in test mode
                        If (m_blnTestMode) Then
                           SendInfo(String.Format("File {0} (not)deleted", strTemp))
                           RaiseEvent FileDeleted(String.Format("{0} (not)deleted", strTemp), lngSize)
                        Else
                           SendInfo(String.Format("File {0} deleted", strTemp))
                           RaiseEvent FileDeleted(strTemp, lngSize)
                           End If
                     Else
                        ' The file was not deleted nor would be deleted
                        succcess = False
                        ' A Nothing LastError separates a file that was simply not old enough, or
                        ' did not match, from one whose deletion raised an error.
                        If m_FU.LastError Is Nothing Then
                           ' it just was not old enough
                           If m_FU.Information <> "" Then
                              strDescription = String.Format(" ({0})", m_FU.Information)
                           Else
                              strDescription = ""
                              End If
                           If Not m_blnHideSkipped Then
                              SendInfo(String.Format("File {0} skipped{1}", strTemp, strDescription), Drawing.Color.Blue)
                              End If
                           RaiseEvent FileSkipped(strTemp, lngSize)
                        Else
                           ' An exception occured
                           If (m_FU.LastErrorDescription <> "") Then
                              strDescription = String.Format(" ({0})", m_FU.LastErrorDescription)
                           Else
                              strDescription = ""
                              End If
                           SendInfo(String.Format("File {0} not deleted{1}", strTemp, strDescription), Drawing.Color.Red)
                           RaiseEvent FileNotDeleted(strTemp, lngSize)
                           End If
                        End If
                     ' The counter drops for every candidate, whether it was deleted, too young or
                     ' failed, so the newest p_intFilesToKeep files are always saved and younger
                     ' candidates are kept on top of them.
                     intNotDeleted = intNotDeleted - 1
                     End If
               Next
            Else
               SendInfo(String.Format("Folder {0} does not exist", p_strPath))
               End If
            ' True only if every file here was deleted, or would be in test mode, and every
            ' subfolder walk succeeded. This folder itself is never deleted here; only the caller
            ' deletes it.
            pEmptyFolder = succcess
         Catch e As UnauthorizedAccessException
            ' The message is raised inside its own Try, so a failing handler cannot escape the
            ' Catch block and the function still returns False.
            Try
               SendInfo(e.Message, Drawing.Color.Red)
            Catch ex As Exception
               End Try
            pEmptyFolder = False
         Catch e As Exception
            Try
               ' In a Visual Basic Catch block the Err object reflects the caught exception. These
               ' three codes get the short messages shown, and any other code gets the full
               ' message.
               Select Case Err.Number
                  Case 53 : SendInfo(String.Format("File not found ({0}) ({1})", p_strPath, strInfo), Drawing.Color.Red)
                  Case 70 : SendInfo(String.Format("Permission denied ({0})", p_strPath), Drawing.Color.Red)
                  Case 76 : SendInfo(String.Format("Path not found ({0}) ({1})", p_strPath, strInfo), Drawing.Color.Red)
                  Case Else
                     strMsg = String.Format("{0}.{1}: {2}", Me.GetType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message)
                     SendInfo(strMsg, Drawing.Color.Red)
                  End Select
            Catch ex As Exception
               End Try
            pEmptyFolder = False
            End Try
         End Function

      Private Function pRemoveEmptySubFolders(ByVal p_strPath As String, ByVal p_blnKeepReadOnly As Boolean) As Boolean
         Dim succcess As Boolean = True 'whether this folder had an error, i.e. whether the program should attempt to delete this folder
         Dim FolderInfo As DirectoryInfo
         Dim SubDir As DirectoryInfo
         Dim SubFolders As DirectoryInfo()

         Try
            If ((Trim(p_strPath) = "") Or (Trim(p_strPath) = "\") Or (Trim(p_strPath) = "/")) Then
               SendInfo(String.Format("Illegal Dir: '{0}'", p_strPath))
               pRemoveEmptySubFolders = False
               Exit Function
               End If

            ' Get a "class" for the path
            FolderInfo = New DirectoryInfo(p_strPath)

            If (FolderInfo.Exists) Then
               ' First get all directorys
               SubFolders = FolderInfo.GetDirectories
               ' Only direct subfolders of the start folder are checked; nothing deeper is walked.
               For Each SubDir In SubFolders
                  Application.DoEvents()
                  ' Only files directly in the subfolder are counted. A subfolder holding only
                  ' subfolders passes this check, and the non-recursive delete then fails and is
                  ' reported in red.
                  If (SubDir.GetFiles.Length = 0) Then
                     'if no files in the folder, i.e. if the folder is empty
                     'attempt to delete the folder
                     DeleteFolder(SubDir.FullName, p_blnKeepReadOnly)
                  Else
                     'this folder is not empty, so don´t delete the folder and set up a failure
                     succcess = False
                     If Not m_blnHideSkipped Then
                        SendInfo(String.Format("Folder {0} skipped", SubDir.FullName), Drawing.Color.Blue)
                        End If
                     End If
                  Next 'each subdir
            Else
               SendInfo(String.Format("Folder {0} does not exist", p_strPath))
               End If
            pRemoveEmptySubFolders = succcess
         Catch e As Exception
            If Err.Number = 70 Then
               SendInfo(String.Format("Permission denied ({0})", p_strPath), Drawing.Color.Red)
            Else
               Dim strMsg As String = String.Format("{0}.{1}: {2}", Me.GetType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message)
               SendInfo(strMsg, Drawing.Color.Red)
               End If
            pRemoveEmptySubFolders = False
            End Try
         End Function

      ''' <summary>
      ''' Deletes the single file p_strFileName if FileUtilities.DeleteOldFile accepts it.
      ''' </summary>
      Private Function pRemoveOldFile(ByVal p_strFileName As String, ByVal p_strFileMask As String, _
            ByVal p_intDaysToKeep As Integer, ByVal p_blnIgnoreLastAccessed As Boolean, _
            ByVal p_blnKeepReadOnly As Boolean) As Boolean
         Dim succcess As Boolean = True
         Dim CurFile As FileInfo

         Try
            If ((Trim(p_strFileName) = "") Or (Trim(p_strFileName) = "\") Or (Trim(p_strFileName) = "/")) Then
               SendInfo(String.Format("Illegal File: '{0}'", p_strFileName))
               pRemoveOldFile = False
               Exit Function
               End If

            ' Get a "class" for the file
            CurFile = New FileInfo(p_strFileName)

            If (CurFile.Exists) Then
               If (m_FU.DeleteOldFile(p_strFileName, p_strFileMask, p_intDaysToKeep, p_blnIgnoreLastAccessed, m_blnTestMode, p_blnKeepReadOnly)) Then
                  If (m_blnTestMode) Then
                     SendInfo(String.Format("File {0} (not)deleted", p_strFileName))
                  Else
                     SendInfo(String.Format("File {0} deleted", p_strFileName))
                     End If
               Else
                  succcess = False
                  SendInfo(String.Format("File {0} not deleted", p_strFileName))
                  End If
            Else
               SendInfo(String.Format("File {0} does not exist", p_strFileName))
               End If
            pRemoveOldFile = succcess
         Catch e As Exception
            Dim strMsg As String = String.Format("{0}.{1}: {2}", Me.GetType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message)
            SendInfo(strMsg, Drawing.Color.Red)
            pRemoveOldFile = False
            End Try
         End Function

      ''' <summary>
      ''' Returns True when the folder was deleted, or would have been in test mode.
      ''' </summary>
      Public Function DeleteFolder(ByVal p_strPath As String, ByVal p_blnKeepReadOnly As Boolean) As Boolean
         Try
            ' Empty, "\" and "/" are refused. A lone "\" would name the root of the current drive.
            If ((Trim(p_strPath) = "") Or (Trim(p_strPath) = "\") Or (Trim(p_strPath) = "/")) Then
               SendInfo(String.Format("Illegal Dir: '{0}'", p_strPath))
               Return False
               End If
            ' Get a "class" for the path
            Dim FolderInfo As New DirectoryInfo(p_strPath)
            ' With p_blnKeepReadOnly a read-only folder is kept and returns False, so a parent
            ' counts it as not removed.
            If (p_blnKeepReadOnly) Then
               ' Keep the folder if its ReadOnly
               If ((FolderInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) Then
                  If Not m_blnHideSkipped Then
                     SendInfo(String.Format("Folder {0} read only", p_strPath), Drawing.Color.Blue)
                     End If
                  Return False ' Failure!
                  End If
               End If
            ' Remove ReadOnly folder attribute if exists
            If Not (m_blnTestMode) Then
               ' The ReadOnly attribute is cleared first because Delete refuses a read-only
               ' folder. Delete is not recursive, so a folder that still has content throws, is
               ' reported in red and returns False.
               If ((FolderInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) Then
                  FolderInfo.Attributes = FolderInfo.Attributes And Not FileAttributes.ReadOnly
                  End If
               ' Delete the folder
               FolderInfo.Delete()
               End If
            If (m_blnTestMode) Then
               SendInfo(String.Format("Folder {0} (not)deleted", p_strPath))
            Else
               SendInfo(String.Format("Folder {0} deleted", p_strPath))
               End If
            Return True
         Catch e As Exception
            Dim strMsg As String = String.Format("{0}.{1}: {2}", Me.GetType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, e.Message)
            SendInfo(String.Format("Failed to delete folder {0}", p_strPath), Drawing.Color.Red)
            Return False
            End Try
         End Function

      ''' <summary>
      ''' Exceptions thrown by event handlers are swallowed, so a failing display never aborts a
      ''' delete or copy half way.
      ''' </summary>
      Private Sub SendInfo(ByVal strText As String)
         Try
            SendInfo(strText, Drawing.Color.Black)
         Catch e As Exception
            ' Do nothing
            End Try
         End Sub

      Private Sub SendInfo(ByVal strText As String, ByVal Color As System.Drawing.Color)
         Try
            RaiseEvent FileTreeChange(strText, Color)
         Catch e As Exception
            ' Do nothing
            End Try
         End Sub

      ''' <summary>
      ''' An empty string is sent at the end of each public operation to clear the status bar.
      ''' </summary>
      Private Sub SendUpdateStatusBar(ByVal strText As String)
         Try
            RaiseEvent UpdateStatusBar(strText)
         Catch e As Exception
            ' Do nothing
            End Try
         End Sub

#End Region

      ''' <summary>
      ''' Sorts FileInfo objects ascending by LastWriteTime, oldest first, whatever
      ''' p_blnIgnoreLastAccessed is. Files with equal times may come in any order, and objects that
      ''' are not FileInfo fail the cast.
      ''' </summary>
      Public Class FileDateComparer
         Inherits Object
         Implements IComparer

#Region "IComparer Members"

         ''' <summary>
         ''' Compares two files
         ''' </summary>
         ''' <param name="x">First file to compare</param>
         ''' <param name="y">Second file to compare</param>
         ''' <returns>-1 if x is older than y, 1 if x is newer than y and 0 if same</returns>
         ''' <remarks></remarks>
         Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            ' Takes (two) Object references as arguments
            ' (since IComparer is used for general objects - like lists)
            ' Returns: integer (-1, 0 or 1)
            ' We need to cast them as input arguments are type Object
            Dim fi1 As FileInfo = CType(x, FileInfo)
            Dim fi2 As FileInfo = CType(y, FileInfo)

            ' Sort by last write time
            Return Date.Compare(fi1.LastWriteTime, fi2.LastWriteTime)
            End Function

#End Region

         End Class

      End Class

   End Namespace
