/*
 * Reads a voice file kept beside a report's document file, deriving its name from the document
 * file name and loading all its bytes into memory. A separate helper checks whether a path exists
 * through FileUtil.FileExists.
 */
using System.IO;
using IxneLia.WordController2;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
   class VoiceHelperSpeach
    {

        internal byte[] buildVoiceBytesFromFile(SuperReport sr)
        {
            string fileName = getVoiceFileNameFromReportDoumentName(sr);
            string documentNameWoExe = Path.GetFileNameWithoutExtension(sr.WordDocumentFilename);
            FileStream wfs = null;
            BinaryReader windowsReader = null;
            try
            {
                byte[] wBytes;
                using (wfs = File.OpenRead(fileName))
                {
                    using (windowsReader = new BinaryReader(wfs))
                    {
                        // The whole file is read in one call. Its length is converted to int, so a
                        // file over int.MaxValue bytes makes Convert.ToInt32 throw
                        // OverflowException, and a missing file makes File.OpenRead throw before
                        // any read.
                        wBytes = windowsReader.ReadBytes(System.Convert.ToInt32(wfs.Length));        
                    }
                }
                
                return wBytes; 
            }
            finally
            {
                windowsReader = null;
                wfs = null;
            }
        }

        internal string getVoiceFileNameFromReportDoumentName(SuperReport sr)
        {
            // Every dot in the file name becomes an underscore before ".dra" is appended, in the
            // same folder. For example, C:\docs\r12.doc maps to C:\docs\r12_doc.dra.
            string fileName = Path.Combine(
                Path.GetDirectoryName(sr.WordDocumentFilename),
                Path.GetFileName(sr.WordDocumentFilename).Replace(".", "_") + ".dra");
            return fileName;
        }

        internal bool IsVoiceFieExistLocally(string fullPath)
        {
            return IxneLia.SharedCode2.FileUtil.FileExists(fullPath);
        }
    }
}
