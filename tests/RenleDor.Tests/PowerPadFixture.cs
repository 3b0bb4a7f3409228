using System;
using System.IO;
using System.ServiceModel;
using Microsoft.Office.Interop.Word;
using Microsoft.Win32;
using WcfServiceRenleDor;
using Xunit;

namespace RenleDor.Tests
{
    /// <summary>
    /// PowerPad as the host example starts it, once for the test run: Word's stand-in opens a
    /// document with the title block properties, ThisDocument's Startup runs and hosts the service.
    /// </summary>
    public class PowerPadFixture : IDisposable
    {
        public static readonly string DataFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "RenleDor");
        public readonly Application Word = new Application();
        public readonly LordaTia.ThisDocument Document;
        public readonly IService1 Client;

        public PowerPadFixture()
        {
            Directory.CreateDirectory(DataFolder);
            RegistryKey settings = Registry.CurrentUser.CreateSubKey(@"Software\RenleDor\Settings08");
            string[] titleBlock = { "Acme Structures", "Civil and Structural", "2 High Street", "Newtown NT1 1AA", "Tel : 01234 567890          Fax : 01234 567891" };
            for (int i = 0; i < titleBlock.Length; i++)
                settings.SetValue("T" + (i + 1), titleBlock[i]);
            string file = Path.Combine(Path.GetTempPath(), "powerpad-" + Guid.NewGuid().ToString("N") + ".ppd");
            File.WriteAllText(file, "PowerPad document\nproperty T1: \nproperty T2: \nproperty T3: \nproperty T4: \nproperty T5: \nproperty T6: \n"
                + "header:\n«field=DOCPROPERTY T1|»\nbody:\n\n");
            string address = "http://localhost:" + TestPorts.Next() + "/WcfServiceRenleDor/Service1/";
            LordaTia.ThisDocument.ServiceAddress = address;
            Document = PowerPadHost.Program.Start(Word, file);
            Client = new ChannelFactory<IService1>(new BasicHttpBinding(), address).CreateChannel();
        }

        public static void Export(string name, params string[] lines)
        {
            File.WriteAllLines(Path.Combine(DataFolder, name), lines);
        }

        /// <summary>The document as SaveAs2 writes it, read back from the file.</summary>
        public string Saved()
        {
            string file = Path.GetTempFileName();
            Word.ActiveDocument.SaveAs2(file);
            string text = File.ReadAllText(file);
            File.Delete(file);
            return text;
        }

        public static string ErrorLog()
        {
            string log = Path.Combine(DataFolder, "PowerPad Error Log.txt");
            return File.Exists(log) ? File.ReadAllText(log) : "";
        }

        public static void ClearErrorLog()
        {
            File.Delete(Path.Combine(DataFolder, "PowerPad Error Log.txt"));
        }

        public void Dispose()
        {
            ((IClientChannel)Client).Abort();
            Document.RunShutdown();
        }
    }

    [CollectionDefinition("PowerPad")]
    public class PowerPadCollection : ICollectionFixture<PowerPadFixture>
    {
    }
}
