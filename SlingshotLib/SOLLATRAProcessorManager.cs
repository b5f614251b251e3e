using System;
using System.Collections.Concurrent;
using System.IO;
using System.Threading;
using NLog;

namespace SlingshotLib
{
    /// <summary>
    /// One pass over the folders of SOLLATRAProcessorConfig.xml: each file with the configured extension is
    /// read and moved to the archive folder, or to the error folder when it can't be read or moved. Each
    /// result goes to the results log and the notifications queue. The service calls Run again after each pass.
    /// </summary>
    public class SOLLATRAProcessorManager
    {
        public CancellationTokenSource CancelToken { get; set; }
        public Logger processorLogger;
        public Logger serviceLogger;
        public Logger resultsLogger;
        public ConcurrentQueue<NotificationItem> notificationsQueue;

        public void Run()
        {
            processorLogger.Debug("Running SOLLATRA Processor.");
            foreach (SOLLATRAReader reader in SOLLATRAReader.LoadConfig(processorLogger))
            {
                if (CancelToken.IsCancellationRequested == true) return;
                ProcessFolder(reader);
            }
        }

        private void ProcessFolder(SOLLATRAReader reader)
        {
            processorLogger.Debug("Processing SOLLATRA folder " + reader.workFolder);
            if (Directory.Exists(reader.workFolder) == false)
            {
                processorLogger.Debug("Work folder " + reader.workFolder + " does not exist.");
                return;
            }
            foreach (string file in Directory.GetFiles(reader.workFolder))
            {
                // The extension is matched without regard to case, as Windows does ("AAA 0022.SOLLATRA").
                if (string.Equals(Path.GetExtension(file), "." + reader.fileExtention, StringComparison.OrdinalIgnoreCase) == false) continue;
                if (CancelToken.IsCancellationRequested == true)
                {
                    processorLogger.Debug("Cancelling folder processing.");
                    return;
                }
                NotificationItem item = ProcessFile(file, reader);
                resultsLogger.Info(item.ToString());
                notificationsQueue.Enqueue(item);
            }
        }

        /// <summary>
        /// An empty file holds no voice, so it counts as unreadable (002's "File Corrupt"). A file that
        /// can't be moved to the error folder either stays in the work folder.
        /// </summary>
        private NotificationItem ProcessFile(string file, SOLLATRAReader reader)
        {
            processorLogger.Debug("Processing SOLLATRA file " + file);
            try
            {
                byte[] voice = File.ReadAllBytes(file);
                if (voice.Length == 0) throw new InvalidDataException("The file is empty.");
                return new NotificationItem("Archived", MoveToFolder(file, reader.archiveFolder), voice.Length.ToString() + " bytes read.");
            }
            catch (Exception ex)
            {
                processorLogger.Error("Error while processing file " + file + ":: " + ex.ToString());
                try
                {
                    return new NotificationItem("Error", MoveToFolder(file, reader.errorFolder), ex.Message);
                }
                catch (Exception moveEx)
                {
                    return new NotificationItem("Error", file, ex.Message + " " + moveEx.Message);
                }
            }
        }

        private static string MoveToFolder(string file, string folder)
        {
            Directory.CreateDirectory(folder);
            string toPath = Path.Combine(folder, Path.GetFileName(file));
            File.Move(file, toPath);
            return toPath;
        }
    }
}
