using System;

namespace SlingshotLib
{
    /// <summary>
    /// The outcome of one SOLLATRA file, queued by the processor for the notifications manager.
    /// </summary>
    public class NotificationItem
    {
        public DateTime time = DateTime.Now;
        public string result;
        public string filePath;
        public string message;

        public NotificationItem(string result, string filePath, string message)
        {
            this.result = result;
            this.filePath = filePath;
            this.message = message;
        }

        public override string ToString()
        {
            return time.ToString() + " " + result + ": " + filePath + ". " + message;
        }
    }
}
