using System.Collections.Concurrent;
using System.Threading;
using NLog;

namespace SlingshotLib
{
    /// <summary>
    /// Writes each NotificationItem that the processor queues to the notifications log, checking the queue
    /// every second until CancelToken is cancelled.
    /// </summary>
    public class NotificationsManager
    {
        public CancellationTokenSource CancelToken { get; set; }
        public Logger notificationsLogger;
        public ConcurrentQueue<NotificationItem> notificationsQueue;

        public void Run()
        {
            bool cancelled;
            do
            {
                cancelled = CancelToken.Token.WaitHandle.WaitOne(1000);
                NotificationItem item;
                while (notificationsQueue.TryDequeue(out item))
                {
                    notificationsLogger.Info(item.ToString());
                }
            } while (cancelled == false);
        }
    }
}
