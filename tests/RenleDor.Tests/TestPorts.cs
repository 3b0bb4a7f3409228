using System.Net;
using System.Net.Sockets;

namespace RenleDor.Tests
{
    /// <summary>A free loopback port for each service a test hosts.</summary>
    static class TestPorts
    {
        public static int Next()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }
    }
}
