/*
 * Wraps SharpZipLib to build and read zip archives. ZipFile writes or appends a single disk file,
 * the two ZipFiles overloads build a new archive from disk files or from in-memory streams, and
 * UnZip extracts an archive into a folder. The methods share no state apart from the compression
 * level constant. Every method catches all exceptions, logs them through modOTError.LogError and
 * returns normally without signalling failure.
 */
using ICSharpCode.SharpZipLib.Zip;
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;

public class Zip
{
    /// <summary>
    /// Both ZipFiles overloads use level 9, while the create path of ZipFile uses level 6.
    /// </summary>
    private const int mnCompressLevel = 9;
    public static void ZipFile(string sZipFile, string sFileToZip, bool bAppend)
    {
        try
        {
            FileStream oReader = null;
            FileStream oWriter = null;
            ICSharpCode.SharpZipLib.Zip.ZipFile oZipFileOld = null;
            ZipOutputStream oZipStream = null;
            ZipEntry oEntry = null;
            byte[] aoData = null;
            int nRead = 0;
            try
            {
                // Checked before anything is opened, so a missing source leaves the target zip
                // untouched.
                if (!System.IO.File.Exists(sFileToZip))
                {
                    throw(new System.IO.FileNotFoundException("The specified file " + sFileToZip + "could not be found. Zipping aborted."));
                }

                // If we are appending, add the file to the existing Zip file in place
                //
                if(bAppend)
                {
                    // Append mode needs sZipFile to already exist as a readable archive. The file
                    // is stored under its bare name with no folder part, and the return still runs
                    // the finally block, which closes the archive.
                    oZipFileOld = new ICSharpCode.SharpZipLib.Zip.ZipFile(sZipFile);
                    oZipFileOld.BeginUpdate();
                    oZipFileOld.Add(sFileToZip, Path.GetFileName(sFileToZip));
                    oZipFileOld.CommitUpdate();
                    return;
                }

                // Create the writer stream
                //
                oWriter = new FileStream(sZipFile, bAppend ? FileMode.Open : FileMode.Create);

                // Create the ZIP output stream
                //
                oZipStream = new ZipOutputStream(oWriter);
                oZipStream.SetLevel(6);

                // Add the file to the Zip
                //
                oReader = new FileStream(sFileToZip, FileMode.Open, FileAccess.Read);
                // The buffer is one byte longer than the file, and Read returns the count actually
                // read, which is what gets written. Convert.ToInt32 throws for files over
                // int.MaxValue bytes, and that failure is logged like any other.
                aoData = new byte[Convert.ToInt32(oReader.Length) + 1];
                nRead = oReader.Read(aoData, 0, aoData.Length);
                oEntry = new ZipEntry(Path.GetFileName(sFileToZip));
                oEntry.DateTime = System.DateTime.Now;
                oEntry.Size = oReader.Length;
                oZipStream.PutNextEntry(oEntry);
                oZipStream.Write(aoData, 0, nRead);
            }
            finally
            {
                if(oZipStream != null)
                {
                    // Finish writes the archive's central directory before the stream closes, and
                    // it runs on the error path too.
                    oZipStream.Finish();
                    oZipStream.Close();
                }

                if(oReader != null)
                    oReader.Close();

                if(oZipFileOld != null)
                    oZipFileOld.Close();
            }
        }
        catch(Exception oException)
        {
            DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
        }
    }

    /// <summary>
    /// Keys are entry names inside the archive and values are source file paths, so an entry can be
    /// renamed or placed under a folder path. Entries appear in the dictionary's enumeration order.
    /// </summary>
    public static void ZipFiles(string sZipFile, Dictionary<string, string> filesToZip)
    {
        try
        {
            FileStream oReader = null;
            FileStream oWriter = null;
            ZipOutputStream oZipStream = null;
            ZipEntry oEntry = null;
            byte[] aoData = null;
            int nRead = 0;
            string sFileToZip;

            // Create the writer stream
            //
            using (oWriter = new FileStream(sZipFile, FileMode.Create))
            using (oZipStream = new ZipOutputStream(oWriter))
            {
                oZipStream.SetLevel(mnCompressLevel);

                // Add the file to the Zip
                //
                foreach(string sEntry in filesToZip.Keys)
                {
                    sFileToZip = filesToZip[sEntry];
                    if (!System.IO.File.Exists(sFileToZip))
                    {
                        // Thrown inside the using blocks, so the output streams are disposed
                        // before the outer catch logs the error.
                        throw (new System.IO.FileNotFoundException("The specified file " + sFileToZip + "could not be found. Zipping aborted."));
                    }

                    oReader = new FileStream(sFileToZip, FileMode.Open, FileAccess.Read);
                    aoData = new byte[Convert.ToInt32(oReader.Length) + 1];
                    nRead = oReader.Read(aoData, 0, aoData.Length);
                    oEntry = new ZipEntry(sEntry);
                    oEntry.DateTime = System.DateTime.Now;
                    oEntry.Size = oReader.Length;

                    // The reader is closed before its data is compressed, so only one source file
                    // is open at a time.
                    oReader.Close();
                    oReader = null;

                    oZipStream.PutNextEntry(oEntry);
                    oZipStream.Write(aoData, 0, nRead);
                }
            }
        }
        catch (Exception oException)
        {
            DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
        }
    }

    /// <summary>
    /// Writes the first nNumFiles streams, naming each from asEntryNames at the same index, so both
    /// arrays must hold at least that many items. Each stream must be seekable because its Position
    /// is reset to 0, and the streams are left open for the caller.
    /// </summary>
    public static void ZipFiles(string sZipFile, Stream[] aoFilesToZip, string[] asEntryNames, int nNumFiles)
    {
        try
        {
            FileStream oWriter = null;
            ZipOutputStream oZipStream = null;
            ZipEntry oEntry = null;
            byte[] aoData = null;
            int nRead = 0;
            int i;

            try
            {
                oWriter = new FileStream(sZipFile, FileMode.Create);
                oZipStream = new ZipOutputStream(oWriter);
                oZipStream.SetLevel(mnCompressLevel);

                for (i = 0; i <= nNumFiles - 1; i++)
                {
                    // Add the file to the Zip
                    //
                    aoFilesToZip[i].Position = 0;
                    // Uses the same one-extra-byte buffer as ZipFile, and the whole stream is read
                    // from its start in one call.
                    aoData = new byte[Convert.ToInt32(aoFilesToZip[i].Length) + 1];
                    nRead = aoFilesToZip[i].Read(aoData, 0, aoData.Length);
                    oEntry = new ZipEntry(asEntryNames[i]);
                    oEntry.DateTime = System.DateTime.Now;
                    oEntry.Size = aoFilesToZip[i].Length;
                    oZipStream.PutNextEntry(oEntry);
                    oZipStream.Write(aoData, 0, nRead);

                    aoData = null;
                    aoData = null;
                }
            }
            finally
            {
                if (oZipStream != null)
                {
                    oZipStream.Finish();
                    oZipStream.Close();
                    oZipStream = null;
                }

                if (oWriter != null)
                {
                    oWriter.Close();
                    oWriter = null;
                }
            }
        }
        catch (Exception oException)
        {
            DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
        }
    }

    /// <summary>
    /// Extracts every file entry under sExtractDir, recreating the entry's folders and overwriting
    /// existing files.
    /// </summary>
    public static void UnZip(string sZipFile, string sExtractDir)
    {
        try
        {
            ZipInputStream oZipInputStream = null;
            ZipEntry oZipEntry = null;
            FileStream oFileSystem = null;
            int nSize = 0;
            // One 256001-byte buffer is reused to copy each entry in chunks, so a large entry is
            // never held in memory whole.
            byte[] aoData = new byte[256000 + 1];

            try
            {
                oZipInputStream = new ZipInputStream(File.OpenRead(sZipFile));
                // The trailing separator stops a sibling folder such as out2 from matching the
                // base out.
                string sBaseDir = Path.GetFullPath(sExtractDir + "\\");

                oZipEntry = oZipInputStream.GetNextEntry();
                while (oZipEntry != null)
                {
                    string sFileName = sExtractDir + "\\" + oZipEntry.Name;

                    // Only extract entries that resolve to a location inside the extraction folder
                    //
                    if (!Path.GetFullPath(sFileName).StartsWith(sBaseDir, StringComparison.OrdinalIgnoreCase))
                    {
                        // A skipped entry is read past without writing anything; for example,
                        // ..\x.txt resolves outside the base and is dropped.
                        oZipEntry = oZipInputStream.GetNextEntry();
                        continue;
                    }

                    // Creates the parent folder. For a directory entry such as sub/, this is the
                    // folder itself, which is all that entry needs.
                    if (!Directory.Exists(Path.GetDirectoryName(sFileName)))
                    {
                        Directory.CreateDirectory(Path.GetDirectoryName(sFileName));
                    }

                    if (!oZipEntry.IsDirectory)
                    {
                        oFileSystem = new FileStream(sFileName, FileMode.Create, FileAccess.Write);

                        while (true)
                        {
                            // Read returns 0 at the end of the current entry, not at the end of
                            // the archive.
                            nSize = oZipInputStream.Read(aoData, 0, aoData.Length);
                            if (nSize <= 0)
                                break;
                            oFileSystem.Write(aoData, 0, nSize);
                        }
                        oFileSystem.Close();
                    }
                    oZipEntry = oZipInputStream.GetNextEntry();
                }
            }
            finally
            {
                if (oFileSystem != null)
                    oFileSystem.Close();
                if (oZipInputStream != null)
                    oZipInputStream.Close();
            }
        }
        catch (Exception oException)
        {
            DravoNo.modOTError.LogError(oException, oException.GetHashCode(), oException.Message, oException.StackTrace, true);    // log error
        }
    }
}
