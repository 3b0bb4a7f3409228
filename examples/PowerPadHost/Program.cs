using System;
using System.IO;
using System.Threading;
using Microsoft.Office.Interop.Word;
using Microsoft.Office.Tools.Word;

namespace PowerPadHost
{
    /// <summary>
    /// Does Word's part for the PowerPad customization: opens the document file given (or starts a
    /// new one), creates ThisDocument and runs its Startup, which hosts the RenleDor service; when
    /// stopped (Ctrl+C or a line on standard input), runs Shutdown and saves the document to the file.
    /// </summary>
    public class Program
    {
        /// <summary>Opens the document and starts the customization on it.</summary>
        public static LordaTia.ThisDocument Start(Application word, string path)
        {
            Document document = File.Exists(path) ? word.Documents.Open(path) : word.Documents.Add();
            var thisDocument = new LordaTia.ThisDocument(new Factory(word, document));
            thisDocument.RunStartup();
            return thisDocument;
        }

        static void Main(string[] args)
        {
            string path = Path.GetFullPath(args[0]);
            var word = new Application();
            var stopped = new ManualResetEvent(false);
            Console.CancelKeyPress += (s, e) => { e.Cancel = true; stopped.Set(); };
            // A line on standard input stops it too; at the end of the input it waits for Ctrl+C.
            new Thread(() => { if (Console.In.ReadLine() != null) stopped.Set(); }) { IsBackground = true }.Start();
            LordaTia.ThisDocument thisDocument = Start(word, path);
            Console.WriteLine("PowerPad open on " + path + "; RenleDor service at " + LordaTia.ThisDocument.ServiceAddress);
            stopped.WaitOne();
            thisDocument.RunShutdown();
            word.ActiveDocument.SaveAs2(path);
            Console.WriteLine("saved " + path);
        }
    }
}
