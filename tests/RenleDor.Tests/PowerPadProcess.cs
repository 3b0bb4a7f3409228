using System;
using System.Diagnostics;
using System.IO;
using System.ServiceModel;
using WcfServiceRenleDor;

namespace RenleDor.Tests
{
    /// <summary>
    /// PowerPad started as its users start it: the host example runs in its own process on a
    /// document file, and a WCF client of the test's drives the service. Stopping it saves the
    /// document, which is then read back.
    /// </summary>
    public sealed class PowerPadProcess : IDisposable
    {
        public static readonly string DataFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "RenleDor");

        readonly Process host;
        public readonly string file = Path.Combine(Path.GetTempPath(), "powerpad-" + Guid.NewGuid().ToString("N") + ".ppd");
        public readonly IService1 Client;
        public string Output = "";
        /// <summary>The host's working folder, where a document that was never saved is saved.</summary>
        public readonly string WorkingFolder = Path.Combine(Path.GetTempPath(), "powerpad-host-" + Guid.NewGuid().ToString("N"));

        /// <summary>Starts PowerPad on a document file holding the given text, or on a new document when it is null.</summary>
        public PowerPadProcess(string document = "PowerPad document\nheader:\nbody:\n\n")
        {
            Directory.CreateDirectory(DataFolder);
            if (document != null)
                File.WriteAllText(file, document);
            string address = "http://localhost:" + TestPorts.Next() + "/WcfServiceRenleDor/Service1/";
            Directory.CreateDirectory(WorkingFolder);
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PowerPadHost.exe") + "\" \"" + file + "\" " + address)
            {
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
                WorkingDirectory = WorkingFolder,
            };
            host = Process.Start(start);
            // The host says so once the service is open.
            string line;
            while ((line = host.StandardOutput.ReadLine()) != null && !line.StartsWith("PowerPad open"))
                Output += line + "\n";
            if (line == null)
                throw new InvalidOperationException("PowerPad did not start: " + Output + host.StandardError.ReadToEnd());
            Output += line + "\n";
            Client = new ChannelFactory<IService1>(new BasicHttpBinding(), address).CreateChannel();
        }

        /// <summary>Stops the host, which saves the document, and gives back what was saved after "body:".</summary>
        public string Stop()
        {
            ((IClientChannel)Client).Abort();
            host.StandardInput.WriteLine();
            Output += host.StandardOutput.ReadToEnd();
            host.WaitForExit();
            return File.ReadAllText(file);
        }

        public static string Body(string saved)
        {
            return saved.Substring(saved.IndexOf("body:\n") + 6);
        }

        public static void Export(string name, params string[] lines)
        {
            File.WriteAllLines(Path.Combine(DataFolder, name), lines);
        }

        static readonly string ErrorLogFile = Path.Combine(DataFolder, "PowerPad Error Log.txt");

        public static string ErrorLog()
        {
            return File.Exists(ErrorLogFile) ? File.ReadAllText(ErrorLogFile) : "";
        }

        public static void ClearErrorLog()
        {
            File.Delete(ErrorLogFile);
        }

        public void Dispose()
        {
            if (!host.HasExited)
                host.Kill();
            File.Delete(file);
            Directory.Delete(WorkingFolder, true);
        }
    }
}

namespace RenleDor.Tests
{
    /// <summary>The PowerPad tests share the data folder's export files, so they run one at a time.</summary>
    [Xunit.CollectionDefinition("PowerPad")]
    public class PowerPadCollection
    {
    }
}
