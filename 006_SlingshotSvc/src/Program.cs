using System.ServiceProcess;

namespace SlingshotSvc
{
    static class Program
    {
        /// <summary>
        /// Hands the service to the service control manager (mono-service here).
        /// </summary>
        static void Main()
        {
            ServiceBase.Run(new SlingshotSvc());
        }
    }
}
