using System;
using System.IO;
using Microsoft.VisualBasic;
using System.Reflection;
using ElraVan.Common;

namespace ElraVan.DiskBench
{
    /// <summary>
    /// Copies a directory tree.
    /// </summary>
    public class CopyTree
    {
        /// <summary>
        /// Determines if existing files should not be replaced.
        /// </summary>
        public bool DontReplaceExistingFiles = false;
        /// <summary>
        /// Determines if only real errors should be logged.
        /// </summary>
        public bool OnlyLogErrors = false;

        /// <summary>
        /// Dir to copy.
        /// </summary>
        private readonly string mSourceDir;
        /// <summary>
        /// Destination dir.
        /// </summary>
        private readonly string mDestinationDir;
        /// <summary>
        /// File operations utility funktions.
        /// </summary>
        private readonly FileUtilities mFU;

        /// <summary>
        /// Defines a new event for a copied file.
        /// </summary>
        public delegate void FileCopiedEventHandler(long pSize);
        /// <summary>
        /// Called when a file was copied. Passes the size of the copied file.
        /// </summary>
        public event FileCopiedEventHandler FileCopied;

        /// <summary>
        /// Copies a directory tree.
        /// </summary>
        /// <param name="pSourceDir">Source dir.</param>
        /// <param name="pDestinationDir">Dest dir.</param>
        public CopyTree(string pSourceDir, string pDestinationDir)
        {
            mSourceDir = pSourceDir;
            mDestinationDir = pDestinationDir;
            mFU = new FileUtilities();
        }

        /// <summary>
        /// Performs the copy.
        /// </summary>
        public bool Start()
        {
            // Copy complete Source directory
            try {
                // Any exception escaping the recursion turns into false. Callers cannot tell a
                // partial copy from a failed start.
                return CopyPath(mSourceDir, mDestinationDir);
            } catch (System.Exception ex) {
                return false;
            }
        }

        /// <summary>
        /// Copies dirs and files.
        /// </summary>
        private bool CopyPath(string pSourcePath, string pDestinationPath)
        {
            try {
                bool allOk = true;

                // Validierung Quell- und Zielpfad
                if (pSourcePath == "") return false;
                if (pDestinationPath == "") return false;
                DirectoryInfo sourceDir = new DirectoryInfo(pSourcePath);
                if (sourceDir.Exists) {
                    // A destination inside the source path is refused, since copying into it would
                    // recurse into the new copies. Both paths end with a backslash for the test, so
                    // a sibling such as "C:\Data2" under source "C:\Data" is copied.
                    if (StringUtilities.StartsWith(StringUtilities.CheckPathEnding(pDestinationPath), StringUtilities.CheckPathEnding(pSourcePath))) {
                        // destination is subdir of sourcedir -> not allowed!
                        return false;
                    }
                    DirectoryInfo destDir = new DirectoryInfo(pDestinationPath);
                    if (!destDir.Exists)
                        if (!mFU.CreateTree(pDestinationPath)) return false;

                    // Rekursive Aufruf für jedes Unterverzeichnis
                    DirectoryInfo[] arrDirInfo = sourceDir.GetDirectories();
                    foreach (DirectoryInfo subDir in arrDirInfo) {
                        // Subdirectories are copied before the files of this level. A failure in
                        // one branch clears allOk but does not stop the remaining branches or
                        // files.
                        if (!CopyPath(subDir.FullName, StringUtilities.CheckPathEnding(pDestinationPath) + subDir.Name)) allOk = false;
                    }

                    // Kopieren aller Files im aktuellen Verzeichnis
                    FileInfo[] arrFilesInfo = sourceDir.GetFiles();
                    foreach (FileInfo fileInfo in arrFilesInfo) {
                        // The destination name is built from this level's path plus the source
                        // file name, so the tree keeps its shape under the destination.
                        if (!CopyFile(fileInfo.FullName, StringUtilities.CheckPathEnding(pDestinationPath) + fileInfo.Name)) allOk = false;
                    }
                } else {
                    // Es wurde kein Verzeichnis uebergeben
                    if (!CopyFile(pSourcePath, pDestinationPath)) allOk = false;
                }
                return allOk;
            } catch (System.Exception ex) {
                string errorText =
                    string.Format("{0}.{1}: {2}",
                    GetType().FullName,
                    MethodBase.GetCurrentMethod().Name,
                    ex.Message);
                // The error text is built but not passed on. The caller only sees false.
                return false;
            }
        }

        /// <summary>
        /// Copy a file.
        /// </summary>
        private bool CopyFile(string pSourceFile, string pDestinationFile)
        {
            try {
                FileInfo info = new FileInfo(pSourceFile);
                // The size is read before copying, so the event reports the source length even if
                // the copy changes or locks the file.
                long fileSize = info.Length;
                if (DontReplaceExistingFiles && File.Exists(pDestinationFile)) return true;
                if (mFU.CopyFile(pSourceFile, pDestinationFile)) {
                    // FileCopied is raised only after a successful copy. A benchmark summing these
                    // sizes therefore counts only bytes that were actually written.
                    FileCopied?.Invoke(fileSize);
                    return true;
                } else return false;
            } catch (System.Exception ex) {
                string errorText =
                    string.Format("{0}.{1}: {2}",
                    GetType().FullName,
                    MethodBase.GetCurrentMethod().Name,
                    ex.Message);
                return false;
            }
        }

    }

}
