/*
 * Starts SlingshotSvc without a service control manager by calling its protected OnStart and
 * OnStop through reflection. It then checks that a readable file is archived and an empty one
 * moved to the error folder, that an old archived file is purged, that each outcome reaches the
 * logs, and that each background task ends after stop.
 */
using System;
using System.IO;
using System.Reflection;
using System.ServiceProcess;
using System.Threading;
using System.Threading.Tasks;
using NUnit.Framework;

namespace SlingshotSvc.Tests
{
    [TestFixture]
    public class SlingshotSvcTest
    {
        /// <summary>
        /// Uses the sample SOLLATRAProcessorConfig.xml and NLog.config beside the assembly.
        /// </summary>
        [Test]
        public void StartedServiceProcessesFilesAndStopEndsTasks()
        {
            string baseDir = AppDomain.CurrentDomain.BaseDirectory;
            string folders = Path.Combine(baseDir, "SOLLATRA");
            // Removes folders left by an earlier run, so the checks below see only this run's
            // files.
            if (Directory.Exists(folders)) Directory.Delete(folders, true);
            Directory.CreateDirectory(Path.Combine(folders, "work"));
            Directory.CreateDirectory(Path.Combine(folders, "archive"));
            File.WriteAllText(Path.Combine(folders, "work/T0001.SOLLATRA"), "voice");
            // An empty file counts as unreadable, so it should go to the error folder.
            File.WriteAllText(Path.Combine(folders, "work/T0002.sollatra"), "");
            string oldFile = Path.Combine(folders, "archive/T0000.sollatra");
            File.WriteAllText(oldFile, "old voice");
            // Backdated 31 days, so the cleaner's first pass deletes it whenever the purge age is
            // 30 days or less.
            File.SetLastWriteTime(oldFile, DateTime.Now.AddDays(-31));
            string notificationsLog = Path.Combine(baseDir, "notificationsLog.log");
            File.Delete(notificationsLog);

            SlingshotSvc svc = new SlingshotSvc();
            MethodInfo onStart = typeof(ServiceBase).GetMethod("OnStart", BindingFlags.NonPublic | BindingFlags.Instance);
            MethodInfo onStop = typeof(ServiceBase).GetMethod("OnStop", BindingFlags.NonPublic | BindingFlags.Instance);
            onStart.Invoke(svc, new object[] { new string[0] });
            // Notifications are written about once a second; this waits up to 10 seconds for T0002
            // to appear. The result is not checked, so the assertions below report whatever is
            // missing.
            SpinWait.SpinUntil(() => File.Exists(notificationsLog) && File.ReadAllText(notificationsLog).Contains("T0002"), 10000);
            onStop.Invoke(svc, null);

            Assert.IsTrue(File.Exists(Path.Combine(folders, "archive/T0001.SOLLATRA")));
            Assert.IsTrue(File.Exists(Path.Combine(folders, "error/T0002.sollatra")));
            Assert.IsFalse(File.Exists(oldFile));
            StringAssert.Contains("Archived: " + Path.Combine(folders, "archive/T0001.SOLLATRA"), File.ReadAllText(notificationsLog));
            StringAssert.Contains("Error: " + Path.Combine(folders, "error/T0002.sollatra"), File.ReadAllText(Path.Combine(baseDir, "resultsLog.log")));
            // The task fields are read by name, so renaming them breaks this check; each must
            // finish within 5 seconds of OnStop.
            foreach (string task in new string[] { "_sollatraProcessorTask", "_notificationsTask", "_folderCleanerTask" })
            {
                Task t = (Task)typeof(SlingshotSvc).GetField(task, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(svc);
                Assert.IsTrue(SpinWait.SpinUntil(() => t.IsCompleted, 5000), task);
            }
        }
    }
}
