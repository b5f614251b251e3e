/*
 * Every hour, deletes archive and error files older than each reader's purge age. The first pass
 * runs at once, and the loop ends when CancelToken is cancelled. The configuration is reloaded on
 * every pass.
 */
using System;
using System.IO;
using System.Threading;
using NLog;

namespace SlingshotLib
{
    /// <summary>
    /// Deletes the files older than the purge age from the archive and error folders of
    /// SOLLATRAProcessorConfig.xml: once at start, then every hour until CancelToken is cancelled.
    /// </summary>
    public class FolderCleanerManager
    {
        /// <summary>
        /// Must be set before Run, which waits on its token between passes.
        /// </summary>
        public CancellationTokenSource CancelToken { get; set; }
        public Logger logger;

        public void Run()
        {
            do
            {
                try
                {
                    foreach (SOLLATRAReader reader in SOLLATRAReader.LoadConfig(logger))
                    {
                        PurgeFolder(reader.archiveFolder, reader.purgeAge);
                        PurgeFolder(reader.errorFolder, reader.purgeAge);
                    }
                }
                catch (Exception ex)
                {
                    logger.Error("Error while cleaning folders:: " + ex.ToString());
                }
            } while (CancelToken.Token.WaitHandle.WaitOne(TimeSpan.FromHours(1)) == false);
        }

        private void PurgeFolder(string folder, int days)
        {
            if (Directory.Exists(folder) == false) return;
            // With days = 30, a file last written 31 days ago is before oldest and is deleted; one
            // written 29 days ago is kept.
            DateTime oldest = DateTime.Now.AddDays(-days);
            foreach (string file in Directory.GetFiles(folder))
            {
                if (File.GetLastWriteTime(file) >= oldest) continue;
                // Each delete has its own try, so one locked file does not stop the rest; only
                // files directly in the folder are checked.
                try
                {
                    File.Delete(file);
                    logger.Info("Deleted " + file + ", older than " + days.ToString() + " days.");
                }
                catch (Exception ex)
                {
                    logger.Error("Could not delete " + file + ":: " + ex.Message);
                }
            }
        }
    }
}
