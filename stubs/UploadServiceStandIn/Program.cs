// Stand-in for the remote upload, logging and update services: usage `mono UploadServiceStandIn.exe <port> <recordsFolder>`.
// Binds 127.0.0.1 only. Each service is one file, registered by one line below; it runs until it is killed.
using System;
using System.Threading;
using Valvatec.EnterpriseLibrary.TraceListeners.LoggingServiceReference;

namespace UploadServiceStandIn
{
    internal static class Program
    {
        private static void Main(string[] args)
        {
            StandInHost host = new StandInHost(int.Parse(args[0]), args[1]);

            host.Handle("ping", Ping.Answer);
            host.Handle("UpdateService", UpdateCheck.Answer);
            host.Host<LoggingService, ILoggingService>("LoggingService");
            host.Host<UploadService, Valvatec.SmartanalysisD.UploadClient.Library.DigitalSmartManagerWcf.IDigitalSmartManagerService>("DigitalSmartManagerService");

            host.Start();
            Console.WriteLine("Stand-in listening on " + host.BaseAddress);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
