using System;
using System.ServiceModel;
using System.Threading;
using WcfServiceRenleDor;

namespace LordaTia
{
    /// <summary>
    /// The PowerPad document. On Startup it brings the title block and the document's GUID up to
    /// date and hosts the RenleDor service, through which the RenleDor program has it print its
    /// export, run its Word actions and print the calculation wizard; Shutdown closes the host.
    /// </summary>
    public partial class ThisDocument
    {
        /// <summary>Where the RenleDor program reaches the service.</summary>
        public static string ServiceAddress = "http://localhost:8734/WcfServiceRenleDor/Service1/";

        private ServiceHost serviceHost;

        private void ThisDocument_Startup(object sender, System.EventArgs e)
        {
            Registry registry = new Registry();
            registry.getAndUpdateFields();
            registry.updateGUID();

            // The operations run on the document's own thread, as Word runs its customizations;
            // Mono's WCF does not do this itself.
            SynchronizationContext documentThread = SynchronizationContext.Current;
            Action<Action> onDocumentThread = work =>
            {
                if (documentThread == null)
                    work();
                else
                    documentThread.Send(state => work(), null);
            };
            Service1 service = new Service1();
            service.vScrollPrintDelegate = () => onDocumentThread(() => new VScrollPrint().main());
            service.wordActionsDelegate = () => onDocumentThread(() => new WordAction().main());
            service.setCalcDelegate = () => onDocumentThread(() => new CalculationWizard().main());
            serviceHost = new ServiceHost(service, new Uri(ServiceAddress));
            serviceHost.AddServiceEndpoint(typeof(IService1), new BasicHttpBinding(), "");
            serviceHost.Open();
        }

        private void ThisDocument_Shutdown(object sender, System.EventArgs e)
        {
            serviceHost.Close();
        }
    }
}
