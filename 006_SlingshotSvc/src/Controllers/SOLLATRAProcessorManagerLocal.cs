/*
 * Loads a list of folder settings from an XML file beside the executable and, one folder at a
 * time, enumerates the files with the configured extension and hands each file to a per-file step
 * whose results are tallied and logged. Run drives the whole pass: it rebuilds the settings
 * through LoadConfig, then calls ProcessFolder for each work folder. The cancellation source in
 * CancelToken is checked between folders and between files, and it must be assigned before Run is
 * called.
 */
using System;
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.IO;
using NLog;
using System.Threading;
using System.Xml;

namespace SlingshotSvc.Controllers
{
    /// <summary>
    /// Reads a list of folders from SOLLATRAProcessorConfig.xml and enumerates files with the configured
    /// extension in each work folder. Each pass of Run reloads the config.
    /// </summary>
    public class SOLLATRAProcessorManagerLocal
    {
        /// <summary>
        /// Settings for one folder entry; LoadConfig fills each field from a child element of one
        /// entry node.
        /// </summary>
        internal class SOLLATRAReaderLocal
        {
            public string workFolder;
            public string errorFolder;
            public string archiveFolder;
            public string fileExtention;
        }

        /// <summary>
        /// Run and ProcessFolder read this without a null check, so a null value ends Run with a
        /// NullReferenceException.
        /// </summary>
        public CancellationTokenSource CancelToken { get; set; }

        private List<SOLLATRAReaderLocal> sollatraReaders;

        private Logger processorLogger = LogManager.GetLogger("processorLog");
        private Logger resultsLogger = LogManager.GetLogger("resultsLog");
        private Logger serviceLogger = LogManager.GetLogger("serviceLog");

        /// <summary>
        /// Per-file outcome; ProcessFolder counts Success, Skipped and Error, while Undefined only
        /// raises the total files read.
        /// </summary>
        private enum FileProcessResult
        {
            Success = 0,
            Error = 1,
            Skipped = 2,
            Undefined = 3,
        }

        /// <summary>
        /// Cancellation between folders returns quietly, but cancellation inside a folder throws
        /// out of Run from ProcessFolder.
        /// </summary>
        public void Run()
        {
            //Load config
            processorLogger.Debug("Running SOLLATRA Processor.");
            LoadConfig();
            foreach (SOLLATRAReaderLocal reader in sollatraReaders)
            {
                if (CancelToken.IsCancellationRequested == true) return;
                //Work folder first, if there are failures, it will go to sub-folder errors.
                ProcessFolder(reader.workFolder, reader.fileExtention);
            }
        }


        /// <summary>
        /// Builds a new list on every call, so entries removed from the XML disappear on the next
        /// pass of Run.
        /// </summary>
        private void LoadConfig()
        {
            processorLogger.Debug("Loading SOLLATRA Processor Config.");
            sollatraReaders = new List<SOLLATRAReaderLocal>();

            string configFile = AppDomain.CurrentDomain.BaseDirectory + "SOLLATRAProcessorConfig.xml";
            processorLogger.Debug("Trying to load config file " + configFile);

            // With no file the list stays empty, so Run finishes after a 10 second pause without
            // touching any folder.
            if (File.Exists(configFile) == false)
            {
                processorLogger.Debug("Config file " + configFile + " does not exist.");
                Thread.Sleep(10000);
            }
            else
            {
                processorLogger.Debug("Loading XML file " + configFile);
                XmlDocument configDoc = new XmlDocument();
                configDoc.Load(configFile);
                // The absolute path only matches entry nodes directly under a root element named
                // dssreaders.
                XmlNodeList firstLevelNodeList = configDoc.DocumentElement.SelectNodes("/dssreaders/dssreader");

                foreach (XmlNode node in firstLevelNodeList)
                {
                    SOLLATRAReaderLocal newReader = new SOLLATRAReaderLocal();
                    // If any of the child elements is missing, SelectSingleNode returns null and
                    // reading InnerText throws, which ends LoadConfig and Run.
                    newReader.workFolder = node.SelectSingleNode("workfolder").InnerText;
                    newReader.errorFolder = node.SelectSingleNode("errorfolder").InnerText;
                    newReader.archiveFolder = node.SelectSingleNode("workfolder").InnerText;
                    newReader.fileExtention = node.SelectSingleNode("fileext").InnerText;
                    sollatraReaders.Add(newReader);
                }
                processorLogger.Debug("Read XML config file done. Found " + sollatraReaders.Count.ToString() + " folders to read.");
            }
        }

        /// <summary>
        /// The result starts as Undefined and becomes Success once the debug log call completes;
        /// Error is returned only if that call throws.
        /// </summary>
        private FileProcessResult ProcessFile(string filePath)
        {
            FileProcessResult result = FileProcessResult.Undefined;
            try
            {
                processorLogger.Debug("Processing SOLLATRA file " + filePath);
                result = FileProcessResult.Success;
            }
            catch (Exception ex)
            {
                processorLogger.Error("Error while processing file " + filePath + ":: " + ex.ToString());
                result = FileProcessResult.Error;
            }
            return result;
        }

        /// <summary>
        /// The four counters feed the summary logs, whether the loop finishes or is cancelled.
        /// </summary>
        private void ProcessFolder(string folderPath, string fileExt)
        {
            int numberOfFilesRead = 0;
            int succesfullTransferredFiles = 0;
            int filesWithException = 0;
            int unmatchedFiles = 0;

            processorLogger.Debug("Processing SOLLATRA folder " + folderPath);
            //Open all sollatra files in working folder and process
            foreach (string file in System.IO.Directory.EnumerateFiles(folderPath, "*." + fileExt))
            {
                if (CancelToken.IsCancellationRequested == true)
                {
                    processorLogger.Debug("Cancelling folder processing. Processed {0} files: {1} success, {2} skipped, {3} errors.", numberOfFilesRead, succesfullTransferredFiles, unmatchedFiles, filesWithException);
                    // The counts are logged first; the OperationCanceledException thrown here then
                    // leaves ProcessFolder and Run.
                    CancelToken.Token.ThrowIfCancellationRequested();
                }
                FileProcessResult rslt = ProcessFile(file);
                // Each file also costs a 2 second pause after the switch, so 30 files take at
                // least about 60 seconds.
                numberOfFilesRead++;
                switch (rslt)
                {
                    case FileProcessResult.Success:
                        succesfullTransferredFiles++;
                        break;
                    case FileProcessResult.Skipped:
                        unmatchedFiles++;
                        break;
                    case FileProcessResult.Error:
                        filesWithException++;
                        break;
                }
                //6/21/2017 Introducing a sleep here. 
                Thread.Sleep(2000);
            }
            processorLogger.Debug("Finished processing folder. Processed {0} files: {1} success, {2} skipped, {3} errors.", numberOfFilesRead, succesfullTransferredFiles, unmatchedFiles, filesWithException);
        }

    }
}
