using System;
using System.Linq;
using System.Security;
using System.Xml.Linq;
using com.sntl.licensing;

namespace CalsaVex
{
    /// <summary>
    /// Asks the licence server, through the licensing runtime's application context, for the
    /// features it licenses and the clients that hold them. A LicensingException from the runtime
    /// goes through to the caller, whose loops read features and clients until one is raised.
    /// </summary>
    public static class SntlQuery
    {
        private const string Scope = "<sentinelScope/>";

        private static ApplicationContext appContext;
        private static string contactServer = string.Empty;

        /// <summary>
        /// Makes the context that later queries use, for the given contact server.
        /// </summary>
        public static void CreateContext(string server)
        {
            if (appContext != null)
            {
                appContext.Dispose();
                appContext = null;
            }
            using (com.sntl.licensing.Attribute attribute = new com.sntl.licensing.Attribute())
            {
                attribute.set("contact_server", server);
                appContext = new ApplicationContext(attribute);
            }
            contactServer = server;
        }

        /// <summary>
        /// The context made by CreateContext; with none made, one that searches for a licence manager.
        /// </summary>
        private static ApplicationContext Context
        {
            get
            {
                if (appContext == null)
                {
                    appContext = new ApplicationContext();
                }
                return appContext;
            }
        }

        public static CloudFeature GetFeatureInfo(int index)
        {
            XElement feature = Query(string.Format("<sentinelQuery query=\"featureInfo\" index=\"{0}\" version=\"1.0\"/>", index), "feature");
            CloudFeature cloudFeature = new CloudFeature(Value(feature, "featureName"), Value(feature, "featureVersion"), Value(feature, "entitlementId"))
            {
                TotalSeats = Value(feature, "totalSeats"),
                SeatsInUse = Value(feature, "seatsInUse"),
                SeatsCheckedOut = Value(feature, "seatsCheckedOut"),
                LeaseExpiryDate = Value(feature, "leaseExpiryDate"),
                FeatureActivationDate = Value(feature, "activationDate"),
                FeatureExpiryDate = Value(feature, "expiryDate")
            };
            cloudFeature.DisplayOrder = FeatureDisplayOrder.DisplayOrder(cloudFeature.Name, cloudFeature.Version);
            return cloudFeature;
        }

        public static Client GetClientInfo(string feature, string version, int index)
        {
            XElement client = Query(string.Format("<sentinelQuery query=\"clientInfo\" featureName=\"{0}\" featureVersion=\"{1}\" index=\"{2}\" version=\"1.0\"/>",
                SecurityElement.Escape(feature), SecurityElement.Escape(version), index), "client");
            return new Client
            {
                UserName = Value(client, "userName"),
                Hostname = Value(client, "hostName"),
                FeatureCheckedOut = Value(client, "featureCheckedOut"),
                StartTime = Value(client, "startTime"),
                EndTime = Value(client, "endTime")
            };
        }

        /// <summary>
        /// The text of the tree's server node: the contact server the context was made for.
        /// </summary>
        public static string AppContextInformation()
        {
            return string.IsNullOrEmpty(contactServer) ? "Licence Server" : string.Format("Licence Server {0}", contactServer);
        }

        private static XElement Query(string query, string element)
        {
            XDocument answer = XDocument.Parse(Context.getInfo(Scope, query));
            return answer.Descendants(element).First();
        }

        private static string Value(XElement parent, string name)
        {
            XElement child = parent.Element(name);
            return child == null ? string.Empty : child.Value;
        }
    }
}
