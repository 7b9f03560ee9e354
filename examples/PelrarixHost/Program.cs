using System;
using System.Threading;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Common.Instrumentation;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Host;

namespace PelrarixHost
{
    /// <summary>
    /// Starts the framework with the plug-ins beside this program, as 023's MainForm_Load does after its licence
    /// check, runs until Enter (or the end of the input) or Ctrl+C, then asks the application to shut down.
    /// </summary>
    public static class Program
    {
        public static int Main(string[] args)
        {
            var ctx = new StartupContext(args);
            PelrarixLogger.Register(ctx, "vxplates", true, false);
            IContainer container = null;
            try
            {
                Bootstrap.Start(ctx, new ConsoleAlert(), c => container = c, null);
            }
            catch (TerminateApplicationException e)
            {
                Console.Error.WriteLine(e.Message);
                return -1;
            }

            var stop = new ManualResetEventSlim();
            Console.CancelKeyPress += (s, e) =>
            {
                e.Cancel = true;
                stop.Set();
            };
            new Thread(() =>
            {
                Console.ReadLine();
                stop.Set();
            }) { IsBackground = true }.Start();
            Console.WriteLine("Started; press Enter to stop.");
            stop.Wait();

            container.Resolve<IEventAggregator>().PublishEvent(new ApplicationShutdownRequested());
            return 0;
        }

        private class ConsoleAlert : IUserAlert
        {
            public void Alert(string message)
            {
                Console.WriteLine(message);
            }
        }
    }
}
