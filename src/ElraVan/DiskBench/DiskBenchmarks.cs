/*
 * Times disk operations and reports each as a transfer rate: copying one file, copying a directory
 * tree through CopyTree, writing a generated file and reading a file back. Each run checks its
 * inputs, times the work with TimeIt, builds a long and a short result text, passes the chosen one
 * to LogText and finally clears the status bar through LogStatus. The write and read runs take
 * their settings from fields that SetCreateFileBenchParams or SetReadFileBenchParams must fill
 * first, while the copy runs take arguments. Errors inside a run are mostly shown in a message box
 * instead of being thrown.
 */
using System;
using System.IO;
using Microsoft.VisualBasic;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text;
using ElraVan.Common;

namespace ElraVan.DiskBench
{
    /// <summary>
    /// Diverse Disk-Benchmarks.
    /// </summary>
    public class DiskBenchmarks
    {

        // Delegate für Status-LOG in Ausgabe-Textbox
        internal delegate void LogTextEventHandler(string pText);
        /// <summary>
        /// Receives each finished result text; without a subscriber, results are only kept in
        /// Result and ShortResult.
        /// </summary>
        internal event LogTextEventHandler LogText;

        // Delegate für Status-Bar
        internal delegate void LogStatusEventHandler(string pText);
        internal event LogStatusEventHandler LogStatus;
        /// <summary>
        /// Progress label: "Preparing", then "Writing ..." or "Reading ...", and "Finished" once
        /// CreateFileBench or ReadFileBench ends, even after an error.
        /// </summary>
        private string mState = "";

        private string mResult = "";
        private string mShortResult = "";

        /// <summary>
        /// Target file of CreateFileBench and source file of ReadFileBench; both the Set...Params
        /// methods write it.
        /// </summary>
        private string mDestination;
        private bool mKillDest;
        private long mFilesize;
        private int mBlocks;
        /// <summary>
        /// Running totals for DirCopyBench, raised by the FileCopied handler during a tree copy.
        /// </summary>
        private long mCopyDirSize = 0;
        private int mFilesCopied = 0;
        private bool mUseShortResult = false;

        private void AddText(string pText)
        {
            try {
                // The handler is copied to a local so an unsubscribe between the null test and the
                // call cannot leave a null to invoke.
                LogTextEventHandler handler = LogText;
                if (handler != null) handler(pText);
            } catch {
            }
        }

        private void UpdateStatusBar(string pText)
        {
            try {
                LogStatusEventHandler handler = LogStatus;
                if (handler != null) handler(pText);
            } catch {
            }
        }

        /// <summary>
        /// Keeps the JIT from inlining or optimizing this method.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
        internal void FileCopyBench(string pSource, string pDestination, bool pKillDest, bool pUseShortResult)
        {
            try {
                if (Strings.Trim(pSource) == "") {
                    Interaction.MsgBox("Please specify a source file!", MsgBoxStyle.OkOnly, null);
                    return;
                }
                if (Strings.Trim(pDestination) == "") {
                    Interaction.MsgBox("Please specify a destination!", MsgBoxStyle.OkOnly, null);
                    return;
                }
                if (Strings.Trim(pSource) == Strings.Trim(pDestination)) {
                    Interaction.MsgBox("Please specify different files!", MsgBoxStyle.OkOnly, null);
                    return;
                }
                // The size is read before the copy and is the byte count used for the rate.
                long fileSize = new FileUtilities().GetFileSize(pSource);

                UpdateStatusBar(string.Format("Copy {0}...", pSource));
                // ===== execute test on file copy =====
                TimeIt zeit = new TimeIt();
                // Only the copy itself is timed; the value is reported as milliseconds.
                long lnganzeit = zeit.Time(delegate {
                    FileSystem.FileCopy(pSource, pDestination);
                });
                // Deletion happens after timing, so it does not count toward the measured time.
                if (pKillDest) FileSystem.Kill(pDestination);
                // ===== execute test on file copy =====

                mResult = string.Format("Copied {1} to {2}{0}  Size: {3} bytes{0}  Time: {4} ms{0}  Transfer Rate: {5} MB/s{0}", "\r\n", pSource, 
                    pDestination, fileSize, lnganzeit, Strings.Format(fileSize / (lnganzeit * 1.024 * 1024d), "0.000"));
                mShortResult = string.Format("{0}; {1}; {2} bytes; {3} ms; {4} MB/s", pSource, 
                    pDestination, fileSize, lnganzeit, Strings.Format(fileSize / (lnganzeit * 1.024 * 1024d), "0.000"));
                if (pUseShortResult) AddText(mShortResult); else AddText(mResult);
            } catch (System.Exception ex) {
                string errorText =
                    string.Format("{0}.{1}: {2}",
                    GetType().FullName,
                    MethodBase.GetCurrentMethod().Name,
                    ex.Message);
                Interaction.MsgBox(errorText, MsgBoxStyle.OkOnly, null);
            } finally {
                UpdateStatusBar("");
            }
        }

        internal void DirCopyBench(string pSource, string pDestination, bool pUseShortResult)
        {
            try {
                if (Strings.Trim(pSource) == "") {
                    Interaction.MsgBox("Please specify a source dir!", MsgBoxStyle.OkOnly, null);
                    return;
                }
                if (Strings.Trim(pDestination) == "") {
                    Interaction.MsgBox("Please specify a destination!", MsgBoxStyle.OkOnly, null);
                    return;
                }
                CopyTree copyTree = new CopyTree(pSource, pDestination);
                // Counters are reset before subscribing, so totals cover only this run.
                mCopyDirSize = 0;
                mFilesCopied = 0;
                // CopyTree raises FileCopied only after a file copies successfully, so failed
                // files are left out of both totals.
                copyTree.FileCopied += FileCopied;

                UpdateStatusBar(string.Format("Copy {0}...", pSource));
                // ===== execute test on file copy =====
                TimeIt zeit = new TimeIt();
                long lnganzeit = zeit.Time(delegate {
                    copyTree.Start();
                });
                // Detaches the handler once the timed copy is done, so no later event reaches the
                // counters.
                copyTree.FileCopied -= FileCopied;
                // ===== execute test on file copy =====

                mResult = string.Format("Copied {0} to {1}{2}  Files copied: {3}{2}  Size: {4} bytes{2}  Time: {5} ms{2}  Transfer Rate: {6} MB/s{2}", pSource, 
                    pDestination, "\r\n", 
                    mFilesCopied, mCopyDirSize,
                    lnganzeit, Strings.Format(mCopyDirSize / (lnganzeit * 1.024 * 1024d), "0.000"));
                mShortResult = string.Format("{0}; {1}; {2} files copied ; {3} bytes; {4} ms; {5} MB/s", pSource, 
                    pDestination, mFilesCopied, mCopyDirSize,
                    lnganzeit, Strings.Format(mCopyDirSize / (lnganzeit * 1.024 * 1024d), "0.000"));
                if (pUseShortResult) AddText(mShortResult); else AddText(mResult);
            } catch (System.Exception ex) {
                string errorText =
                    string.Format("{0}.{1}: {2}",
                    GetType().FullName,
                    MethodBase.GetCurrentMethod().Name,
                    ex.Message);
                Interaction.MsgBox(errorText, MsgBoxStyle.OkOnly, null);
            } finally {
                UpdateStatusBar("");
            }
        }

        /// <summary>
        /// Counts one file and adds its size per event; checked arithmetic turns an overflow into
        /// an exception that is logged as text rather than shown in a message box.
        /// </summary>
        private void FileCopied(long pSize)
        {
            try {
                checked {
                    mFilesCopied += 1;
                    mCopyDirSize += pSize;
                }
            } catch (System.Exception ex) {
                string errorText =
                    string.Format("{0}.{1}: {2}",
                    GetType().FullName,
                    MethodBase.GetCurrentMethod().Name,
                    ex.Message);
                AddText(errorText);
            }
        }

        internal string State {
            get { return mState; }
        }
        internal string Result {
            get { return mResult; }
        }
        internal string ShortResult {
            get { return mShortResult; }
        }

        /// <summary>
        /// Must run before CreateFileBench, which reads every field set here, and clears any
        /// earlier results.
        /// </summary>
        internal void SetCreateFileBenchParams(string pDestination, bool pKillDest, long pFilesize, int pBlocks, bool pUseShortResult)
        {
            mDestination = pDestination;
            mKillDest = pKillDest;
            mFilesize = pFilesize;
            mBlocks = pBlocks;
            mUseShortResult = pUseShortResult;
            mState = "";
            mResult = "";
            mShortResult = "";
        }

        [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
        internal void CreateFileBench()
        {
            string block = "";
            try {
                mState = "";
                mResult = "";
                mShortResult = "";
                UpdateStatusBar("Preparing...");
                mState = "Preparing";
                // Integer division sets the block length, e.g. 1,048,576 bytes over 4 blocks gives
                // 262,144 characters each; zero blocks throws here and ends in the message box.
                block = GenerateString(mFilesize / mBlocks);
                UpdateStatusBar("Writing " + mDestination + "...");
                mState = string.Format("Writing {0}", mDestination);
                // ===== execute test on file write =====
                TimeIt zeit = new TimeIt();
                // The block string is built before timing starts, so only writing the file is
                // measured.
                long lnganzeit = zeit.Time(delegate {
                    // One byte a character, so the padding character "Å" keeps the file at the
                    // requested size.
                    using (StreamWriter writer = new StreamWriter(mDestination, false, Encoding.GetEncoding(28591))) {
                        // Writes the same block mBlocks times; the writer is opened with
                        // overwrite, so an existing file is replaced.
                        int blockCount = mBlocks;
                        for (int i = 1; i <= blockCount; i += 1) writer.Write(block);
                    }
                });
                // Deletes the written file only after the timing.
                if (mKillDest) FileSystem.Kill(mDestination);
                // ===== execute test on file write =====

                mResult = string.Format("Created file: {0}{1}  Size: {2} bytes{1}  Time: {3} ms{1}  Transfer Rate: {4} MB/s{1}", mDestination, "\r\n", 
                    mFilesize, lnganzeit, 
                    Strings.Format(mFilesize / (lnganzeit * 1.024 * 1024d), "0.000"));
                mShortResult = string.Format("{0}; {1} bytes; {2} ms; {3} MB/s", mDestination, 
                    mFilesize, lnganzeit, 
                    Strings.Format(mFilesize / (lnganzeit * 1.024 * 1024d), "0.000"));
                if (mUseShortResult) AddText(mShortResult); else AddText(mResult);
            } catch (System.Exception ex) {
                string errorText =
                    string.Format("{0}.{1}: {2}",
                    GetType().FullName,
                    MethodBase.GetCurrentMethod().Name,
                    ex.Message);
                Interaction.MsgBox(errorText, MsgBoxStyle.OkOnly, null);
            } finally {
                // Drops the reference to the possibly large block string.
                block = "";
                UpdateStatusBar("");
                mState = "Finished";
            }
        }

        /// <summary>
        /// Here mBlocks sets the read buffer size in MiB; call this before ReadFileBench.
        /// </summary>
        internal void SetReadFileBenchParams(string pDestination, int pBlocks, bool pUseShortResult)
        {
            mDestination = pDestination;
            mBlocks = pBlocks;
            mUseShortResult = pUseShortResult;
            mState = "";
            mResult = "";
            mShortResult = "";
        }

        internal void ReadFileBench()
        {
            FileUtilities mFU = new FileUtilities();
            // 4 gives a 4,194,304-byte buffer; the checked product overflows from 2048 upward, and
            // since this runs before the try, that exception goes to the caller.
            int bufferSize = checked(mBlocks * 1024 * 1024);
            byte[] Buffer = new byte[checked(bufferSize + 1)];
            try {
                mState = "";
                mResult = "";
                mShortResult = "";
                mState = "Reading " + mDestination;
                UpdateStatusBar(mState);
                // A collection before timing makes one less likely during the timed read.
                GC.Collect();
                long fileSize = mFU.GetFileSize(mDestination);
                // ===== execute test on file read =====
                TimeIt zeit = new TimeIt();
                long lnganzeit = zeit.Time(delegate {
                    // FileShare.None keeps other processes from opening the file during the
                    // measured read.
                    using (FileStream stream = new FileStream(mDestination, FileMode.Open, FileAccess.Read, FileShare.None)) {
                        // Reads until Read returns 0, which marks the end of the file; the data is
                        // discarded.
                        while (stream.Read(Buffer, 0, bufferSize) != 0) { }
                    }
                });

                mResult = string.Format("Read file: {0}{1}  Size: {2} bytes{1}  Time: {3} ms{1}  Transfer Rate: {4} MB/s{1}", mDestination, "\r\n", 
                    fileSize, lnganzeit, 
                    Strings.Format(fileSize / (lnganzeit * 1.024 * 1024d), "0.000"));
                mShortResult = string.Format("{0}; {1} bytes; {2} ms; {3} MB/s", mDestination, 
                    fileSize, lnganzeit, 
                    Strings.Format(fileSize / (lnganzeit * 1.024 * 1024d), "0.000"));
                if (mUseShortResult) AddText(mShortResult); else AddText(mResult);
            } catch (System.Exception ex) {
                string errorText =
                    string.Format("{0}.{1}: {2}",
                    GetType().FullName,
                    MethodBase.GetCurrentMethod().Name,
                    ex.Message);
                Interaction.MsgBox(errorText, MsgBoxStyle.OkOnly, null);
            } finally {
                UpdateStatusBar("");
                mState = "Finished";
            }
        }

        /// <summary>
        /// Builds a string of exactly pStringSize characters: whole copies of a fixed text first,
        /// then "Å" padding for the remainder.
        /// </summary>
        public string GenerateString(long pStringSize)
        {
            StringBuilder sb = new StringBuilder();
            long patternLength = Strings.Len("ElraVan Diskbench File 123456789, visit us at http://www.elravan.example. Download DiskBench today! Why are you reading this file?");
            try {
                // Integer division gives the number of whole copies that fit, so for a size of 2.5
                // text lengths two copies are appended.
                long repeatCount = pStringSize / patternLength;
                checked {
                    for (long i = 1L; i <= repeatCount; i++) {
                        sb.Append("ElraVan Diskbench File 123456789, visit us at http://www.elravan.example. Download DiskBench today! Why are you reading this file?");
                    }

                    // Pads the remaining pStringSize mod text-length characters one at a time; a
                    // size below one text length is all padding, and zero or negative sizes give
                    // an empty string.
                    while (sb.Length < pStringSize) {
                        sb.Append("Å");
                    }

                    return sb.ToString();
                }
            } catch (System.Exception ex) {
                string errorText =
                    string.Format("{0}.{1}: {2}",
                    GetType().FullName,
                    MethodBase.GetCurrentMethod().Name,
                    ex.Message);
                Interaction.MsgBox(errorText, MsgBoxStyle.OkOnly, null);
                // After an error the partly built string is returned, so callers may get fewer
                // characters than requested.
                return sb.ToString();
            }
        }

    }
}
