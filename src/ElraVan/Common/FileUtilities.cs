using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using System.Xml.XPath;
using System.Text;


namespace ElraVan.Common
{
    /// <summary>
    /// This class is not thread-safe.
    /// </summary>
    class FileUtilities
    {

        #region CONSTANTS

        private const short cNoError = 0;
        private const short cErrorSuccess = 0;
        private const short cSeErrNoassoc = 31;
        private const string cDateFormat = "yyyy-MM-dd HH.mm.ss";

        #endregion

        #region API_DECLARATIONS
#pragma warning disable RCS1102, RCS1246
        private abstract class NativeMethods
        {
            [System.Runtime.InteropServices.DllImport("kernel32", EntryPoint = "GetWindowsDirectoryA", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
            public static extern int GetWindowsDirectory([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)] ref string lpBuffer, int nSize);
            [System.Runtime.InteropServices.DllImport("kernel32", EntryPoint = "GetShortPathNameA", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
            public static extern int GetShortPathName([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)] ref string lpszLongPath, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)] ref string lpszShortPath, int cchBuffer);
            [System.Runtime.InteropServices.DllImport("kernel32", EntryPoint = "GetLongPathNameA", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
            public static extern int GetLongPathName([System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)] ref string lpszShortPath, [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)] ref string lpszLongPath, int cchBuffer);
        }
#pragma warning restore RCS1102, RCS1246

        public enum SpecialFolders : short
        {
            WindowsDesktop = 0x0,
            Programs = 0x2,
            ControlPanel = 0x3,
            Printers = 0x4,
            MyPersonalDocuments = 0x5,
            Favorites = 0x6,
            StartupProgramGroup = 0x7,
            RecentFolder = 0x8,
            SendTo = 0x9,
            RecycleBin = 0xa,
            StartMenu = 0xb,
            DesktopDirectory = 0x10,
            MyComputer = 0x11,
            NetworkNeighborhoodVirtual = 0x12,
            NetworkNeighborhood = 0x13,
            Fonts = 0x14,
            DocumentTemplates = 0x15
        }

        private struct ItemIdList
        {
            public ShItemId mkid;
        }

        private struct ShItemId
        {
            public int cb;
            public byte abID;
        }
        #endregion

        #region PRIVATE_FIELDS
        private string mLastErrorDescription;
        private string mInformation;
        private Exception mLastException;
        #endregion


        #region PUBLIC_PROPERTIES

        public FileUtilities() { }

        public string LastErrorDescription { get => mLastErrorDescription; }

        public Exception LastError { get => mLastException; }

        public string Information { get => mInformation; }

        #endregion


        #region PRIVATE_METHODS

        private bool ClearLastError()
        {
            try
            {
                mLastException = null;
                mLastErrorDescription = string.Empty;
                mInformation = string.Empty;
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        private bool SetLastError(Exception pEx)
        {
            try
            {
                mLastException = pEx;
                mLastErrorDescription = pEx.Message;
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        #endregion


        #region FILE_TYPE_DETECTION
        public bool IsRealZipFile(string pFileName)
        {
            try
            {
                ClearLastError();
                string vZipHeader = "PK" + Microsoft.VisualBasic.Strings.ChrW(3) + Microsoft.VisualBasic.Strings.ChrW(4);
                string vFootPrint1 = "~S" + Microsoft.VisualBasic.Strings.Chr(150) + "F\u0010\0" + Microsoft.VisualBasic.Strings.Chr(150) + "F\u0010\0" + Microsoft.VisualBasic.Strings.Chr(150) + "F\u0010\0" + Microsoft.VisualBasic.Strings.Chr(150) + "" + Microsoft.VisualBasic.Strings.Chr(151) + "" + Microsoft.VisualBasic.Strings.Chr(151) + "F\u0010\0Rich" + Microsoft.VisualBasic.Strings.Chr(150) + "F";
                string vFirstBytes = GetFirstBytesFromFile(pFileName, 4);
                if ((vFirstBytes ?? "") == (vZipHeader ?? ""))
                    return true;
                else
                {
                    vFirstBytes = Microsoft.VisualBasic.Strings.Right(GetFirstBytesFromFile(pFileName, 174), 44);
                    if ((vFirstBytes ?? "") == (vFootPrint1 ?? ""))
                        return true;
                }
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                Microsoft.VisualBasic.Interaction.MsgBox(string.Format("Unable to read {0}.", pFileName), Microsoft.VisualBasic.MsgBoxStyle.Critical, "Error reading file");
                return false;
            }

            return false;
        }

        public bool IsRealRarFile(string pFileName)
        {
            try
            {
                ClearLastError();
                string vZipHeader = "Rar!";
                string vFirstBytes = GetFirstBytesFromFile(pFileName, 4);
                if ((vFirstBytes ?? "") == (vZipHeader ?? ""))
                    return true;
                else
                    return false;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                Microsoft.VisualBasic.Interaction.MsgBox(string.Format("Unable to read {0}.", pFileName), Microsoft.VisualBasic.MsgBoxStyle.Critical, "Error reading file");
                return false;
            }
        }

        public bool IsRealAceFile(string pFileName)
        {
            try
            {
                ClearLastError();
                string vZipHeader = "**ACE**";
                string vFirstBytes = GetFirstBytesFromFile(pFileName, 14);
                vFirstBytes = Microsoft.VisualBasic.Strings.Right(vFirstBytes, 7);
                if ((vFirstBytes ?? "") == (vZipHeader ?? ""))
                    return true;
                else
                    return false;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                Microsoft.VisualBasic.Interaction.MsgBox(string.Format("Unable to read {0}.", pFileName), Microsoft.VisualBasic.MsgBoxStyle.Critical, "Error reading file");
                return false;
            }
        }

        public bool IsRealExeFile(string pFileName)
        {
            try
            {
                ClearLastError();
                string vZipHeader = "MZ" + Microsoft.VisualBasic.Strings.Chr(144) + "\0\u0003\0\0\0\u0004\0\0\0" + Microsoft.VisualBasic.Strings.Chr(255) + Microsoft.VisualBasic.Strings.Chr(255) + "\0";
                string vFirstBytes = GetFirstBytesFromFile(pFileName, 15);
                if ((vFirstBytes ?? "") == (vZipHeader ?? ""))
                    return true;
                else
                    return false;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                Microsoft.VisualBasic.Interaction.MsgBox(string.Format("Unable to read {0}.", pFileName), Microsoft.VisualBasic.MsgBoxStyle.Critical, "Error reading file");
                return false;
            }
        }
        #endregion


        #region SYSTEM_FOLDERS
        public string GetWindowsDir()
        {
            ClearLastError();
            string vBuffer = Microsoft.VisualBasic.Strings.Space(260);
            int vLength = NativeMethods.GetWindowsDirectory(ref vBuffer, Microsoft.VisualBasic.Strings.Len(vBuffer));
            vBuffer = Microsoft.VisualBasic.Strings.UCase(Microsoft.VisualBasic.Strings.Left(vBuffer, vLength));
            return vBuffer;
        }

        public static string GetWindowsSystemDir()
        {
            return Environment.SystemDirectory;
        }

        public static string GetTempDir()
        {
            return Path.GetTempPath();
        }
        #endregion


        #region FILE_I/O
        /// <summary>
        /// Source file will get copied.
        /// Destination file will be overwritten.
        /// </summary>
        public bool CopyFile(string pSourceFileName, string pDestinationFileName)
        {
            try
            {
                ClearLastError();
                FileInfo vSource = new FileInfo(pSourceFileName);
                FileInfo vDest = new FileInfo(pDestinationFileName);
                try
                {
                    if (vDest.Exists)
                        if ((vDest.Attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
                            vDest.Attributes = vDest.Attributes & ~FileAttributes.ReadOnly;
                }
                catch (System.Exception ex1)
                {
                }

                vSource.CopyTo(pDestinationFileName, true);
                return true;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return false;
            }
        }


        public bool DeleteFile(string pFilePath, bool pTestMode, bool pKeepReadOnly)
        {
            return DeleteFile(pFilePath, string.Empty, string.Empty, pTestMode, pKeepReadOnly);
        }

        public bool DeleteFile(string pFilePath, string pFileMask, string pFileKeepMask, bool pTestMode, bool pKeepReadOnly)
        {
            try
            {
                ClearLastError();
                if ((Microsoft.VisualBasic.Strings.Trim(pFilePath) ?? "") == (string.Empty ?? "") | (Microsoft.VisualBasic.Strings.Trim(pFilePath) ?? "") == ("\\" ?? "") | (Microsoft.VisualBasic.Strings.Trim(pFilePath) ?? "") == ("/" ?? ""))
                {
                    Microsoft.VisualBasic.Interaction.MsgBox("Illegal File: " + pFilePath, Microsoft.VisualBasic.MsgBoxStyle.OkOnly, null);
                    return false;
                }
                FileInfo vFileInfo = new FileInfo(pFilePath);
                if (!vFileInfo.Exists)
                {
                    mInformation = "Does not exist";
                    return false;
                }

                if (!string.IsNullOrEmpty(pFileKeepMask))
                {
                    var vKeepMask = new Regex(pFileKeepMask);
                    if (vKeepMask.IsMatch(vFileInfo.Name))
                    {
                        mInformation = "Keep";
                        return false;
                    }
                }
                if (!string.IsNullOrEmpty(pFileMask))
                {
                    var vMask = new Regex(pFileMask);
                    if (!vMask.IsMatch(vFileInfo.Name))
                    {
                        mInformation = "No match";
                        return false;
                    }
                }
                if (pKeepReadOnly)
                    if ((vFileInfo.Attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
                    {
                        mInformation = "read only";
                        return false;
                    }

                if (!pTestMode)
                {
                    if ((vFileInfo.Attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
                        vFileInfo.Attributes = vFileInfo.Attributes & ~FileAttributes.ReadOnly;
                    vFileInfo.Delete();
                }

                return true;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return false;
            }
        }

        /// <summary>
        /// Deletes the file if it was modified before pDaysOld.
        /// Deletes the file if it was last accessed before pDaysOld,
        /// unless pIgnoreLastAccessed=true.
        /// </summary>
        public bool DeleteFile(string pFilePath, string pFileMask, string pFileKeepMask, int pDaysOld, bool pIgnoreLastAccessed, bool pTestMode, bool pKeepReadOnly)
        {
            try
            {
                ClearLastError();
                var vHowOldDate = Microsoft.VisualBasic.DateAndTime.DateAdd(Microsoft.VisualBasic.DateInterval.Day, -pDaysOld, Microsoft.VisualBasic.DateAndTime.Now);
                var vFileModDate = GetFileModDateAsDate(pFilePath);
                var vLastAccessedDate = GetFileAccessedDateAsDate(pFilePath);
                if (DateTime.Compare(vFileModDate, vHowOldDate) > 0)
                {
                    mInformation = "modified " + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(vFileModDate);
                    return false;
                }
                if (!pIgnoreLastAccessed)
                    if (DateTime.Compare(vLastAccessedDate, vHowOldDate) > 0)
                    {
                        mInformation = "accessed " + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(vLastAccessedDate);
                        return false;
                    }
                return DeleteFile(pFilePath, pFileMask, pFileKeepMask, pTestMode, pKeepReadOnly);
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return false;
            }
        }

        /// <summary>
        /// Entire folder will get removed.
        /// </summary>
        public bool Deltree(string pPath)
        {
            try
            {
                ClearLastError();
                if ((Microsoft.VisualBasic.Strings.Trim(pPath) ?? "") == (string.Empty ?? "") | (Microsoft.VisualBasic.Strings.Trim(pPath) ?? "") == ("\\" ?? "") | (Microsoft.VisualBasic.Strings.Trim(pPath) ?? "") == ("/" ?? ""))
                {
                    throw new System.ArgumentException("Error in FileUtilities.Deltree. Illegal Dir: " + pPath);
                }
                Directory.Delete(pPath, recursive: true);
                return true;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return false;
            }
        }

        public bool CreateTree(string pPath)
        {
            try
            {
                if (string.IsNullOrEmpty(pPath))
                    return true;
                DirectoryInfo vDirInfo = new DirectoryInfo(pPath);
                if (vDirInfo.Exists)
                    return true;
                Directory.CreateDirectory(pPath);
                return true;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return false;
            }
        }

        /// <summary>
        /// Uses default ANSI encoding.
        /// </summary>
        [Obsolete("Use the one without pUseLastEncoding", true)]
        public bool WriteBytesToFile(string pFileName, string pDataString, bool pUseLastEncoding)
        {
            return WriteBytesToFile(pFileName, pDataString);
        }

        /// <summary>
        /// Uses default ANSI encoding.
        /// </summary>
        public bool WriteBytesToFile(string pFileName, string pDataString)
        {
            Encoding vEncoding = Encoding.Default;

            try
            {
                ClearLastError();
                byte[] vBuffer = vEncoding.GetBytes(pDataString);
                using (FileStream vFS = File.Open(pFileName, FileMode.Create, FileAccess.Write))
                {
                    vFS.Write(vBuffer, 0, vBuffer.Length);
                }
                return true;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return false;
            }
        }

        public bool WriteFileString(string pFileName, string pDataString, Encoding pEncoding, bool pUsesBOM)
        {
            try
            {
                ClearLastError();
                if (pEncoding == Encoding.UTF8)
                    pEncoding = new UTF8Encoding(false);
                #region enccode
                else if (pUsesBOM)
                    if (pEncoding == Encoding.BigEndianUnicode)
                        pEncoding = new UnicodeEncoding(bigEndian: true, byteOrderMark: false);
                    else if (pEncoding == Encoding.Unicode)
                        pEncoding = new UnicodeEncoding(bigEndian: false, byteOrderMark: false);
                #endregion
                using (StreamWriter vSW = new StreamWriter(pFileName, false, pEncoding))
                {
                    if (pEncoding == Encoding.UTF8 & pUsesBOM)
                        vSW.Write(pEncoding.GetPreamble());
                    vSW.Write(pDataString);
                }
                return true;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return false;
            }
        }

        public bool WriteFileString(string pFileName, string pDataString, Encoding pEncoding)
        {
            try
            {
                ClearLastError();
                using (StreamWriter vSW = new StreamWriter(pFileName, false, pEncoding))
                {
                    vSW.Write(pDataString);
                }
                return true;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return false;
            }
        }
        #endregion

        #region FILE_DATA_ACCESS

        /// <summary>
        /// Looks at the BOM of the file: UTF-8, UTF-16 little endian, otherwise default ANSI.
        /// </summary>
        public Encoding GetFileEncoding(string pFileName)
        {
            try
            {
                byte[] vBuffer = new byte[5];
                using (FileStream vFS = new FileStream(pFileName, FileMode.Open, FileAccess.Read, FileShare.Read))
                {
                    vFS.Read(vBuffer, 0, 4);
                }
                if (vBuffer[0] == 0xEF && vBuffer[1] == 0xBB && vBuffer[2] == 0xBF)
                    return Encoding.UTF8;
                if (vBuffer[0] == 0xFF && vBuffer[1] == 0xFE)
                    return Encoding.Unicode;
                return Encoding.Default;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return null;
            }
        }

        /// <summary>
        /// Reads the entire file into memory.
        /// Take the file as a text file using the default encoding.
        /// </summary>
        public string GetFileString(string pFileName)
        {
            try
            {
                ClearLastError();
                using (StreamReader sr = File.OpenText(pFileName))
                {
                    return sr.ReadToEnd();
                }
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return string.Empty;
            }
        }

        /// <summary>
        /// Reads the entire file into memory.
        /// Ignores the BOM (byte order mask) inside the file
        /// so this should only be used when you're SURE about the encoding of the file
        /// </summary>
        public string GetFileString(string pFileName, Encoding pEncoding, bool pUsesBOM)
        {
            try
            {
                ClearLastError();
                byte[] vBuffer;
                using (FileStream vFS = new FileStream(pFileName, FileMode.Open, FileAccess.Read, FileShare.Read))
                {
                    using (BinaryReader vReader = new BinaryReader(vFS))
                    {
                        vBuffer = vReader.ReadBytes((int)GetFileSize(pFileName));
                    }
                }
                var vRightEncoding = pEncoding;
                if (pEncoding is UTF8Encoding)
                {
                    vRightEncoding = new UTF8Encoding(encoderShouldEmitUTF8Identifier: pUsesBOM);
                }
                else if (pEncoding is UnicodeEncoding)
                {
                    vRightEncoding = new UnicodeEncoding(pEncoding.HeaderName.Equals("utf-16BE"), pUsesBOM);
                }
                else if (pEncoding is UTF32Encoding)
                {
                    vRightEncoding = new UTF32Encoding(bigEndian: false, byteOrderMark: pUsesBOM);
                }
                return vRightEncoding.GetString(vBuffer);
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return string.Empty;
            }
        }

        /// <summary>
        /// Reads the entire file into memory.
        /// ASSUMES THERE IS A PREFIX BOM IN THE FILE MATCHING THE ENCODING YOU SPECIFY.
        /// Would work better if more overloads existed, but use the overload
        /// that specifies pUsesBOM if you're unsure.
        /// </summary>
        public string GetFileString(string pFileName, Encoding pEncoding)
        {
            try
            {
                ClearLastError();
                byte[] vBuffer;
                using (FileStream vFS = new FileStream(pFileName, FileMode.Open, FileAccess.Read))
                {
                    using (BinaryReader vReader = new BinaryReader(vFS))
                    {
                        int vPrefixBOMLength = 0;
                        if (pEncoding == Encoding.Unicode)
                            vPrefixBOMLength = 2;
                        else if (pEncoding == Encoding.UTF8)
                            vPrefixBOMLength = 3;
                        // read out the prefix BOM, ignore it.
                        vReader.ReadBytes(vPrefixBOMLength);
                        vBuffer = vReader.ReadBytes((int)(GetFileSize(pFileName) - vPrefixBOMLength));
                    }
                }
                return pEncoding.GetString(vBuffer);
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return string.Empty;
            }
        }

        public class FileContentAndEncodingUsed
        {
            public string FileContent { get; set; }
            public bool UsesBOM { get; set; }
            public Encoding EncodingUsed { get; set; }
        }

        public FileContentAndEncodingUsed GetFileStringBestGuessEncoding(string pFileName)
        {
            var vUsesBOM = true;
            // try to eyeball the file
            var vBestGuessEncoding = StringUtilities.GetTextEncodingFromString(GetFirstBytesFromFile(pFileName, 10));
            if (vBestGuessEncoding == null)
            {
                // no BOM in file, let's just have to guess...
                vUsesBOM = false;
                vBestGuessEncoding = DiscoverFileEncodingWithoutBOM(pFileName);
            }

            // did we find something?
            string vContent;
            if (vBestGuessEncoding == Encoding.UTF8)
                vContent = GetFileString(pFileName, vBestGuessEncoding, true);
            else
            {
                vContent = GetFileString(pFileName, vBestGuessEncoding, vUsesBOM);
            }
            return new FileContentAndEncodingUsed { FileContent = vContent, EncodingUsed = vBestGuessEncoding, UsesBOM = vUsesBOM };
        }

        /// <summary>
        /// Guesses the encoding of a file that has no BOM.
        /// </summary>
        /// <returns>as soon as it can determine which encoding to use, it returns that one, not the others.  
        /// This sucks because it may not have tried UTF16 for example.  
        /// I need to find a better byte analyzing function for bytes withOUT BOMs and UTF-16 chars.
        /// </returns>
        public Encoding DiscoverFileEncodingWithoutBOM(string pFileName)
        {
            // Read at most 1MB
            var vFI = new FileInfo(pFileName);
            int vReadSize = Math.Min((int)vFI.Length, 1048576);
            byte[] vByteArray = new byte[vReadSize + 1];
            using (FileStream fs = File.Open(pFileName, FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                fs.Read(vByteArray, 0, vReadSize);
            }

            ASCIIEncoding vAscii = new ASCIIEncoding();
            UnicodeEncoding vUni = new UnicodeEncoding(false, false);
            UTF8Encoding vUTF8 = new UTF8Encoding();
            UTF7Encoding vUTF7 = new UTF7Encoding();
            var vAnsi437Encoding = Encoding.GetEncoding(437);
            string vAsciiEL = vAscii.GetString(vByteArray);
            string vUnicodeEL = vUni.GetString(vByteArray);
            string vUtf7_EL = vUTF7.GetString(vByteArray);
            string vUtf8_EL = vUTF8.GetString(vByteArray);
            string vAnsi_EL = Encoding.Default.GetString(vByteArray);
            string vAnsi437_EL = vAnsi437Encoding.GetString(vByteArray);

            if (vAnsi437_EL.Equals(vUtf8_EL))
                return vAnsi437Encoding;
            else if (vAsciiEL.Equals(vUtf8_EL))
                return Encoding.ASCII;
            else if (vAnsi_EL.Equals(vUtf7_EL))
                return Encoding.Default; // default ANSI
            else
            {
                var vBadCharIndex = vUtf8_EL.IndexOf('�');
                if (vBadCharIndex >= 0)
                {
                    if (vAsciiEL.Substring(vBadCharIndex, 1).Equals("?") & (Microsoft.VisualBasic.Strings.Asc(vAnsi437_EL.Substring(vBadCharIndex, 1)) > 127))
                        return vAnsi437Encoding;
                }
                else
                {
                    // no "weird" chars found, must be utf-8
                    return Encoding.UTF8;
                }

                if (ByteArraysAreEqual(vAscii.GetBytes(vAsciiEL), vByteArray))
                    return vAscii;
                else if (ByteArraysAreEqual(Encoding.Unicode.GetBytes(vUnicodeEL), vByteArray))
                    return vUni;
                else if (ByteArraysAreEqual(vUTF7.GetBytes(vUtf7_EL), vByteArray))
                    return vUTF7;
                else if (ByteArraysAreEqual(vUTF8.GetBytes(vUtf8_EL), vByteArray))
                    return vUTF8;
                else if (ByteArraysAreEqual(Encoding.Default.GetBytes(vAnsi_EL), vByteArray))
                    return Encoding.Default; // default ANSI
                else if (ByteArraysAreEqual(vAnsi437Encoding.GetBytes(vAnsi437_EL), vByteArray))
                    return vAnsi437Encoding;
                else
                {
                    // not sure...
                    return null;
                }
            }
        }

        private bool ByteArraysAreEqual(byte[] pArray1, byte[] pArray2)
        {
            if (pArray1.Length != pArray2.Length)
                return false;
            var vLimit = pArray1.Length - 1;
            for (int i = 0, loopTo = vLimit; i <= loopTo; i++)
            {
                if (pArray1[i] != pArray2[i])
                    return false;
            }
            return true;
        }

        public string GetLastBytesFromFile(string pFileName, int pLength)
        {
            byte[] vBuffer = new byte[pLength - 1 + 1];
            var vEncoding = Encoding.Default;
            try
            {
                ClearLastError();
                using (FileStream vFS = File.Open(pFileName, FileMode.Open, FileAccess.Read, FileShare.Read))
                {
                    vFS.Position = GetFileSize(pFileName) - pLength;
                    vFS.Read(vBuffer, 0, pLength);
                }
                return vEncoding.GetString(vBuffer);
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return string.Empty;
            }
        }

        public string GetFirstBytesFromFile(string pFileName, int pLength)
        {
            byte[] vBuffer = new byte[pLength - 1 + 1];
            var vEncoding = Encoding.Default;
            try
            {
                ClearLastError();
                using (FileStream vFS = File.Open(pFileName, FileMode.Open, FileAccess.Read, FileShare.Read))
                {
                    vFS.Read(vBuffer, 0, pLength);
                }
                return vEncoding.GetString(vBuffer);
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return string.Empty;
            }
        }

        public long GetFileSize(string pFileName)
        {
            try
            {
                ClearLastError();
                FileInfo vFileInfo = new FileInfo(pFileName);
                return vFileInfo.Length;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return -1;
            }
        }

        public string GetFileModDate(string pFileName)
        {
            try
            {
                ClearLastError();
                FileInfo vFileInfo = new FileInfo(pFileName);
                return Microsoft.VisualBasic.Strings.Format(vFileInfo.LastWriteTime, cDateFormat);
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return string.Empty;
            }
        }

        public DateTime GetFileModDateAsDate(string pFileName)
        {
            try
            {
                ClearLastError();
                FileInfo vFileInfo = new FileInfo(pFileName);
                return vFileInfo.LastWriteTime;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return DateTime.MinValue;
            }
        }

        public string GetFileAccessedDate(string pFileName)
        {
            try
            {
                ClearLastError();
                FileInfo vFileInfo = new FileInfo(pFileName);
                return Microsoft.VisualBasic.Strings.Format(vFileInfo.LastAccessTime, cDateFormat);
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return null;
            }
        }

        public DateTime GetFileAccessedDateAsDate(string pFileName)
        {
            try
            {
                ClearLastError();
                FileInfo vFileInfo = new FileInfo(pFileName);
                return vFileInfo.LastAccessTime;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return DateTime.MinValue;
            }
        }

        public string FindLargestFile(string pFolderPath)
        {
            string vLargestName = string.Empty;
            try
            {
                ClearLastError();
                long vLargestValue;
                DirectoryInfo vDir = new DirectoryInfo(pFolderPath);
                vLargestValue = 0L;
                FileInfo[] vFiles = vDir.GetFiles();
                for (int i = 0, loopTo = vFiles.Length - 1; i <= loopTo; i++)
                {
                    FileInfo vFile = vFiles[i];
                    if (vLargestValue < vFile.Length)
                    {
                        vLargestName = vFile.Name;
                        vLargestValue = vFile.Length;
                    }
                }
                return vLargestName;
            }
            catch (Exception ex)
            {
                SetLastError(ex);
                return string.Empty;
            }
        }

        /// <summary>
        /// Returns the files of the folder, including those in all sub-folders.
        /// If the path passed in is a file and not a folder, returns just that file.
        /// </summary>
        /// <param name="pFolderPath"></param>
        /// <returns>SortedList with Key=full file path and Value=full file path</returns>
        public static SortedList<string, string> GetAllFileNames(string pFolderPath)
        {
            return GetAllFileNames(pFolderPath, true);
        }

        /// <summary>
        /// Returns the files of the folder, including those in sub-folders if pSearchInSubDirectories is true.
        /// If the path passed in is a file and not a folder, returns just that file.
        /// </summary>
        /// <returns>SortedList with Key=full file path and Value=full file path</returns>
        public static SortedList<string, string> GetAllFileNames(string pFolderPath, bool pSearchInSubDirectories)
        {
            var vReturnList = new SortedList<string, string>();
            if (Directory.Exists(pFolderPath))
            {
                if (pSearchInSubDirectories)
                {
                    var vSubDirs = System.IO.Directory.GetDirectories(pFolderPath);
                    foreach (var vSubDir in vSubDirs)
                    {
                        var vList = GetAllFileNames(vSubDir, pSearchInSubDirectories);
                        var loopTo = vList.Values.Count - 1;
                        for (int vIndex = 0; vIndex <= loopTo; vIndex++)
                            vReturnList.Add(vList.Values[vIndex], vList.Values[vIndex]);
                    }
                }

                var vFileNames = Directory.GetFiles(pFolderPath);
                foreach (string vFilePath in vFileNames)
                {
                    vReturnList.Add(vFilePath, vFilePath);
                }
            }
            else
            {
                // must be a file passed in
                // just return this one value
                vReturnList.Add(pFolderPath, pFolderPath);
            }
            return vReturnList;
        }

        public List<string> GetAllFilesMatchingExtension(string pFolderPath, bool pSearchInSubDirectories, string pFileShouldMatchThisExtension)
        {
            List<string> vReturnValue = new List<string>();
            foreach (KeyValuePair<string, string> vKvp in GetAllFileNames(pFolderPath, pSearchInSubDirectories))
            {
                if (vKvp.Value.EndsWith(pFileShouldMatchThisExtension, StringComparison.CurrentCultureIgnoreCase))
                    vReturnValue.Add(vKvp.Value);
            }

            return vReturnValue;
        }

        public List<string> GetAllFilesMatchingExtensions(string pFolderPath, bool pSearchInSubDirectories, string[] pFileShouldMatchTheseExtensions)
        {
            List<string> vReturnValue = new List<string>();
            foreach (KeyValuePair<string, string> vKvp in GetAllFileNames(pFolderPath, pSearchInSubDirectories))
            {
                foreach (var vExt in pFileShouldMatchTheseExtensions)
                {
                    if (vKvp.Value.EndsWith(vExt, StringComparison.CurrentCultureIgnoreCase))
                    {
                        vReturnValue.Add(vKvp.Value);
                        break;
                    }
                }
            }
            return vReturnValue;
        }

        public string GetFileExtension(string pFileName)
        {
            FileInfo vInfo = new FileInfo(pFileName);
            if (!vInfo.Exists)
                return null;
            return vInfo.Extension;
        }

        /// <summary>
        /// Returns true if the files are ultimately equal and false otherwise
        /// </summary>
        public static bool AreFilesExactDuplicates(string pFileName1, string pFileName2)
        {
            byte[] vBuffer1 = new byte[0x80001];
            byte[] vBuffer2 = new byte[0x80001];
            using (FileStream vFS1 = File.Open(pFileName1, FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                using (FileStream vFS2 = File.Open(pFileName2, FileMode.Open, FileAccess.Read, FileShare.Read))
                {
                    int vBytesRead = 1;
                    while (vBytesRead > 0)
                    {
                        vBytesRead = vFS1.Read(vBuffer1, 0, 524288);
                        if (vFS2.Read(vBuffer2, 0, 524288) != vBytesRead)
                            return false;
                        for (int vPosition = 0; vPosition < vBytesRead; vPosition++)
                        {
                            if (vBuffer1[vPosition] != vBuffer2[vPosition])
                                return false;
                        }
                    }
                }
            }
            return true;
        }

        public bool AreBothFilesIdentical(string pFileName1, string pFileName2)
        {
            byte[] vBuf1;
            byte[] vBuf2;

            try
            {
                ClearLastError();
                if (!new FileInfo(pFileName1).Exists)
                    return false;
                if (!new FileInfo(pFileName2).Exists)
                    return false;

                using (var vFS = new FileStream(pFileName1, FileMode.Open, FileAccess.Read, FileShare.Read))
                {
                    using (var vReader = new BinaryReader(vFS))
                    {
                        vBuf1 = vReader.ReadBytes((int)GetFileSize(pFileName1));
                    }
                }

                using (var vFS = new FileStream(pFileName2, FileMode.Open, FileAccess.Read, FileShare.Read))
                {
                    using (var vReader = new BinaryReader(vFS))
                    {
                        vBuf2 = vReader.ReadBytes((int)GetFileSize(pFileName2));
                    }
                }

                if (vBuf1.Length != vBuf2.Length)
                    return false;

                for (int vI = 0, loopTo = vBuf1.Length; vI < loopTo; vI++)
                {
                    if (vBuf1[vI] != vBuf2[vI])
                        return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        #endregion

    }
}
