/*
 * Hosts a Service1 instance in process on a free loopback port and calls it through a
 * BasicHttpBinding channel, as the PowerPad host's clients do. The test checks that each operation
 * runs the delegate set on that instance, and that a missing delegate faults only the call that
 * needed it.
 */
using System;
using System.ServiceModel;
using WcfServiceRenleDor;
using Xunit;

namespace RenleDor.Tests
{
    public class Service1Tests
    {
        [Fact]
        public void OperationsCallTheHostDelegatesThroughAClientChannel()
        {
            var service = new Service1();
            string called = "";
            service.vScrollPrintDelegate = () => called += "V";
            service.wordActionsDelegate = () => called += "W";
            var address = "http://localhost:" + TestPorts.Next() + "/Service1";
            // A ServiceHost built on an object serves that one instance, so the delegates set
            // above are the ones the calls reach.
            using (var host = new ServiceHost(service, new Uri(address)))
            {
                host.AddServiceEndpoint(typeof(IService1), new BasicHttpBinding(), "");
                host.Open();
                var client = new ChannelFactory<IService1>(new BasicHttpBinding(), address).CreateChannel();
                Assert.True(client.CheckVSTO());
                client.VScrollPrint();
                client.WordActions();
                Assert.Equal("VW", called);
                // SetCalc has no delegate yet: the client sees a fault and the service goes on.
                Assert.ThrowsAny<FaultException>(() => client.SetCalc());
                // Set after the faulted call; the same channel is used again, which shows the
                // fault did not end it.
                service.setCalcDelegate = () => called += "S";
                client.SetCalc();
                Assert.Equal("VWS", called);
                Assert.True(client.CheckVSTO());
                ((IClientChannel)client).Close();
                host.Close();
            }
        }
    }
}
