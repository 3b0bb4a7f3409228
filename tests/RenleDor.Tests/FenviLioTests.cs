/*
 * Tests the wind-loading service end to end over net.tcp: each test instance opens its own service
 * host on a new port and an unsecured channel to it, then aborts the channel and closes the host
 * on dispose. Since xUnit makes a fresh instance for each test, every test begins with a new host
 * and no engine. Authorize must run before any engine call, because before it the service has no
 * engine and each call faults; Site then loads twelve sectors of terrain. The last test skips WCF
 * and drives the engine and its event provider directly.
 */
using System;
using System.IO;
using System.Linq;
using System.ServiceModel;
using BVe32XControl2;
using FenviLio;
using Xunit;

namespace RenleDor.Tests
{
    /// <summary>The wind-loading service through a WCF client of its own, against the example host.</summary>
    public class FenviLioTests : IDisposable
    {
        readonly ServiceHost host;
        readonly IBVe3Class client;

        public FenviLioTests()
        {
            // The port comes from TestPorts.Next, so each host gets an address of its own.
            string address = "net.tcp://localhost:" + TestPorts.Next() + "/FenviLio/BVe3Class";
            host = FenviLioHost.Program.Open(address);
            client = new ChannelFactory<IBVe3Class>(new NetTcpBinding(SecurityMode.None), address).CreateChannel();
        }

        public void Dispose()
        {
            ((IClientChannel)client).Abort();
            host.Close();
        }

        /// <summary>Keys as the RenleDor program passes them, giving the three engine passwords.</summary>
        void Authorize()
        {
            client.method("1A2B3C4D5E6F");
            client.state1(12345678);
            // Even with both keys given, the engine reports that it is not authorized; the tests
            // rely on the engine existing, not on authorization.
            Assert.False(client.AutorizeBve());
        }

        void Site()
        {
            // Every sector gets the same grid data except crest height 10 + k, so sector 3 has
            // crest 13 over an upwind length of 200, obstructions 6 high and 20 apart.
            client.SetSiteID("SU123456", true, 1);
            client.SetBasicData(0, 1, true, 0.02f, 0, true, 1, 22f, 100f);
            for (int k = 0; k < 12; k++)
            {
                client.setFromGrid3(k, 10 + k, 50, 200, 300, 40);
                client.setObsHt(k, 6);
                client.setObsSep(k, 20);
            }
        }

        [Fact]
        public void WelcomesAndNeverAuthorizesButKeepsTheEngine()
        {
            // The welcome needs no engine and no keys.
            Assert.Equal("Ann, Welcome to BraraTix32", client.WelComeMessage("Ann"));
            Authorize();
            Assert.False(client.StartMe());
            Assert.False(client.IsAuthorised());
            // Site calls still work while unauthorized, because Authorize has made the engine.
            client.SetSiteID("IR123", false, 2);
            Assert.Equal("IR123", client.GetStringValue("SiteID"));
            client.method("SHORT");
            // After a five-character key, state1 comes back as a fault rather than a return value.
            Assert.Throws<FaultException>(() => client.state1(1));
        }

        [Fact]
        public void ACallBeforeTheEngineExistsComesBackAsTheHandlersFault()
        {
            // With no engine the call hits a null reference, which the service's global handler
            // turns into a fault naming the method and the message.
            var fault = Assert.Throws<FaultException>(() => client.SetSiteID("SU1", false, 0));
            Assert.Contains("Exception caught at GlobalErrorHandler", fault.Message);
            Assert.Contains("Method: SetSiteID", fault.Message);
            Assert.Contains("Message:Object reference not set", fault.Message);
            // The fault does not stop the service, which still answers the next call.
            Assert.Equal("Bob, Welcome to BraraTix32", client.WelComeMessage("Bob"));
        }

        [Fact]
        public void SiteSetUpIsKeptSavedAndLoaded()
        {
            Authorize();
            Site();
            // The engine's wizard builds the site only when it runs automatically.
            client.SetNewSite("SU654321", true);
            Assert.Equal("SU654321", client.GetStringValue("SiteID"));
            Assert.False(client.GetBooleanValue("GoodSite"));
            client.SetNewSite("SU654321", false);
            Assert.True(client.GetBooleanValue("GoodSite"));
            // Both build calls return 0 for success, and the site stays good.
            Assert.Equal(0, client.BuildSite("SU654321"));
            Assert.Equal(0, client.GBSite());
            Assert.True(client.GetBooleanValue("GoodSite"));
            Assert.Equal(12f, client.GetSingleValue("SiteRange"));
            Assert.Equal(1, client.GetIntegerValue("TopogMode"));
            Assert.True(client.GetBooleanValue("Obstructions"));
            Assert.Equal(13f, client.GetArrayValue("CrestHt", 3));
            Assert.Equal(13f / 200f, client.GetArrayValue("CrestHt/UpwLen", 3), 5);
            // 0.8 times the obstruction height of 6 gives 4.8.
            Assert.Equal(4.8f, client.GetArrayValue("0.8*ObsHt", 3), 5);
            Assert.Equal(20f, client.GetArrayValue("ObsSep", 11));

            client.setFetch(2, 5, 7.5f);
            client.setCat(2, 5, 3);
            // Fetch and category grids are flat arrays of rows 19 long: cell (2, 5) is index 2 *
            // 19 + 5 = 43, and the whole grid of 12 rows holds 228 values.
            Assert.Equal(7.5f, client.Fetch()[2 * 19 + 5]);
            Assert.Equal(3, client.GetCatArray()[2 * 19 + 5]);
            float[] fetch = Enumerable.Range(0, 228).Select(i => i * 0.5f).ToArray();
            int[] cats = Enumerable.Range(0, 228).Select(i => i % 4).ToArray();
            client.setFetchArray(fetch);
            client.setCatArray(cats);
            Assert.Equal(fetch, client.Fetch());
            Assert.Equal(cats, client.GetCatArray());

            client.setDesignCode(5);
            // Design code 5 is rejected, and the code stays 0.
            Assert.Equal(0, client.getDesignCode());
            client.setBaseV(21f);
            client.setDesignCode(2);
            client.setBaseV(26f);
            Assert.Equal(26f, client.getBaseV());
            client.setDesignCode(1);
            // Code 2 keeps its own base velocity of 26, while code 1 reads the 21 set under code
            // 0.
            Assert.Equal(21f, client.GetSingleValue("BaseV"));
            client.setEuroCodeNA(1);
            Assert.Equal(1, client.getEuroCodeNA());
            // National annex 1 is named as the UK annex.
            Assert.Equal("UK National Annex", client.ECNAName());

            string file = Path.GetTempFileName();
            try
            {
                client.Title("Depot");
                Assert.True(client.SaveSite(file));
                // setDefaultSite clears the title and the grid data, so the load below has to
                // restore them from the file.
                Assert.True(client.setDefaultSite());
                Assert.Equal("", client.GetStringValue("Title"));
                Assert.Equal(0f, client.GetArrayValue("CrestHt", 3));
                Assert.True(client.LoadSite(file));
                Assert.Equal("Depot", client.GetStringValue("Title"));
                Assert.Equal(13f, client.GetArrayValue("CrestHt", 3));
                Assert.Equal(fetch, client.Fetch());
                // The base velocity reads 21 again because design code 1 is still current.
                Assert.Equal(21f, client.getBaseV());
            }
            finally
            {
                File.Delete(file);
            }
            // A missing file gives false, not a fault.
            Assert.False(client.LoadSite(Path.Combine(Path.GetTempPath(), "no-such-site.txt")));
        }

        [Fact]
        public void CalculationsAreReadBackAndDesignCodeTwoReadsTheEnValues()
        {
            Authorize();
            Site();
            // 24 is stored under code 2 only; switching back to 0 makes the BS values current for
            // the calculation.
            client.setDesignCode(2);
            client.setBaseV(24f);
            client.setDesignCode(0);
            // The loaded area and the building height are kept as aa and HH.
            Assert.True(client.CalculateAH(10f, 12f));
            Assert.Equal(10f, client.GetSingleValue("aa"));
            Assert.Equal(12f, client.GetSingleValue("HH"));
            Assert.Equal(1.1f, client.GetSingleValue("StdSa"), 5);
            Assert.Equal(1f, client.GetSingleValue("SP"), 5);
            // Obstructions 6 m high lower the effective height of a 12 m building to 12 - 0.8 * 6.
            Assert.Equal(7.2f, client.GetArrayValue("He", 4), 5);
            // Sector 4's gusts are kept to compare after the loaded area changes.
            float bsGust = client.GetArrayValue("BSGust", 4), gust = client.GetArrayValue("gt", 4);
            Assert.True(bsGust > client.GetArrayValue("BSMean", 4));
            // With no season and the standard risk, the design values equal the site values.
            Assert.Equal(client.GetArrayValue("BSMean", 4), client.GetArrayValue("DGMean", 4));
            var bsList = client.GetSingleList("DGMean");
            // The list has one value per sector, twelve in all.
            Assert.Equal(12, bsList.Count);

            client.setDesignCode(2);
            // Under code 2 the design means come from the EN values, so sector 4 no longer matches
            // the list read under code 0.
            Assert.Equal(client.GetArrayValue("ENMean", 4), client.GetArrayValue("DGMean", 4));
            Assert.NotEqual(bsList[4], client.GetSingleList("DGMean")[4]);

            // A larger loaded area lowers the gust factor, and the standard readers follow.
            Assert.True(client.CalculateA(40f));
            Assert.True(client.GetArrayValue("gt", 4) < gust);
            Assert.True(client.GetArrayValue("BSGust", 4) < bsGust);
            Assert.True(client.CalculateUKSd(false));
            // The first SD value is 1, and the standard site type reads as Country.
            Assert.Equal(1f, client.GetArrayValue("SD", 0));
            Assert.Equal("Country", client.GetStringValue("StdSite"));

            // Unknown names give default values of each type, or an empty list, rather than a
            // fault.
            Assert.Equal(0f, client.GetArrayValue("Unknown", 0));
            Assert.Equal(0f, client.GetSingleValue("Unknown"));
            Assert.Equal("", client.GetStringValue("Unknown"));
            Assert.Equal(0, client.GetIntegerValue("Unknown"));
            Assert.False(client.GetBooleanValue("Unknown"));
            Assert.Empty(client.GetSingleList("Unknown"));
        }

        [Fact]
        public void EngineEventsReachHandlersUntilTheyAreRemoved()
        {
            var engine = new BraratixEngine();
            // The provider relays the engine's events to the handlers added through the event
            // interface.
            IBVe32XEvents_Event events = new IBVe32XEvents_EventProvider(engine);
            int calculated = 0, saved = 0, denied = 0;
            IBVe32XEvents_OnCalculatedEventHandler onCalculated = () => calculated++;
            events.OnCalculated += onCalculated;
            events.OnSiteSaved += () => saved++;
            events.OnAccessDenied += () => denied++;
            // A base velocity is set first so that Calculate succeeds.
            engine.BSVb = 20;
            Assert.True(engine.Calculate());
            // authorize refuses, so it raises OnAccessDenied once.
            engine.authorize();
            Assert.Equal(1, calculated);
            Assert.Equal(1, denied);

            events.OnCalculated -= onCalculated;
            engine.Calculate();
            string file = Path.GetTempFileName();
            engine.SaveSite(file);
            File.Delete(file);
            // Once its handler is removed, the second calculation is not counted, while the save
            // raises OnSiteSaved once.
            Assert.Equal(1, calculated);
            Assert.Equal(1, saved);
        }
    }
}
