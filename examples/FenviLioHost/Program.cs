using System;
using System.ServiceModel;
using System.ServiceModel.Description;
using System.Threading;
using FenviLio;

namespace FenviLioHost
{
    /// <summary>
    /// Hosts the wind-loading service as a WCF service library's host does: one BVe3Class per
    /// client session, on a localhost endpoint that keeps sessions, until the process is stopped.
    /// The address may be given as the argument.
    /// </summary>
    public class Program
    {
        public const string DefaultAddress = "net.tcp://localhost:8733/FenviLio/BVe3Class";

        public static ServiceHost Open(string address)
        {
            var host = new ServiceHost(typeof(BVe3Class), new Uri(address));
            // Mono's WCF takes only ServiceBehaviorAttribute from the service class; the class's
            // other service behaviours (its error handler) are added here, as .NET does itself.
            foreach (IServiceBehavior behavior in typeof(BVe3Class).GetCustomAttributes(typeof(IServiceBehavior), true))
            {
                if (!host.Description.Behaviors.Contains(behavior.GetType()))
                    host.Description.Behaviors.Add(behavior);
            }
            host.AddServiceEndpoint(typeof(IBVe3Class), new NetTcpBinding(SecurityMode.None), "");
            host.Open();
            return host;
        }

        static void Main(string[] args)
        {
            string address = args.Length > 0 ? args[0] : DefaultAddress;
            var stopped = new ManualResetEvent(false);
            Console.CancelKeyPress += (s, e) => { e.Cancel = true; stopped.Set(); };
            using (ServiceHost host = Open(address))
            {
                Console.WriteLine("BVe3Class listening on " + address);
                stopped.WaitOne();
                host.Close();
            }
        }
    }
}
