using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using NLog;

namespace SlingshotLib
{
    /// <summary>
    /// One dssreader of SOLLATRAProcessorConfig.xml: the folders the processor reads from and moves to,
    /// the file extension, and the age in days after which the folder cleaner deletes archived and error files.
    /// </summary>
    internal class SOLLATRAReader
    {
        public string workFolder;
        public string errorFolder;
        public string archiveFolder;
        public string fileExtention;
        public int purgeAge;

        // 002's default for purging voice files (PurgeVoiceFilesAge).
        private const int DefaultPurgeAge = 30;

        /// <summary>
        /// Reads the file beside the program each time, so edits apply on the next pass. A relative folder
        /// is taken beside the program too. A missing file gives no readers.
        /// </summary>
        public static List<SOLLATRAReader> LoadConfig(Logger logger)
        {
            List<SOLLATRAReader> readers = new List<SOLLATRAReader>();
            string configFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SOLLATRAProcessorConfig.xml");
            if (File.Exists(configFile) == false)
            {
                logger.Debug("Config file " + configFile + " does not exist.");
                return readers;
            }
            XmlDocument configDoc = new XmlDocument();
            configDoc.Load(configFile);
            foreach (XmlNode node in configDoc.SelectNodes("/dssreaders/dssreader"))
            {
                SOLLATRAReader reader = new SOLLATRAReader();
                reader.workFolder = Folder(node, "workfolder");
                reader.errorFolder = Folder(node, "errorfolder");
                reader.archiveFolder = Folder(node, "archivefolder");
                reader.fileExtention = node.SelectSingleNode("fileext").InnerText;
                XmlNode purgeAgeNode = node.SelectSingleNode("purgeage");
                reader.purgeAge = purgeAgeNode == null ? DefaultPurgeAge : Convert.ToInt32(purgeAgeNode.InnerText);
                readers.Add(reader);
            }
            logger.Debug("Read XML config file " + configFile + ". Found " + readers.Count.ToString() + " folders to read.");
            return readers;
        }

        private static string Folder(XmlNode node, string name)
        {
            return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, node.SelectSingleNode(name).InnerText);
        }
    }
}
