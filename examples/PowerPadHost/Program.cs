using System;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Office.Interop.Word;
using Microsoft.Office.Tools.Word;

namespace PowerPadHost
{
    /// <summary>
    /// Does Word's part for the PowerPad customization: opens the document file given (or starts a
    /// new one), creates ThisDocument and runs its Startup, which hosts the RenleDor service (at
    /// the address given second, if any); when stopped (Ctrl+C or a line on standard input), runs
    /// Shutdown and saves the document to the file. As in Word, the document's work runs on a
    /// thread with a message loop.
    /// </summary>
    public class Program
    {
        /// <summary>Opens the document and starts the customization on it, on the calling (document) thread.</summary>
        public static LordaTia.ThisDocument Start(Microsoft.Office.Interop.Word.Application word, string path)
        {
            Document document = File.Exists(path) ? word.Documents.Open(path) : word.Documents.Add();
            var thisDocument = new LordaTia.ThisDocument(new Factory(word, document));
            thisDocument.RunStartup();
            return thisDocument;
        }

        [STAThread]
        static void Main(string[] args)
        {
            string path = Path.GetFullPath(args[0]);
            if (args.Length > 1)
                LordaTia.ThisDocument.ServiceAddress = args[1];
            var word = new Microsoft.Office.Interop.Word.Application();
            var documentThread = new WindowsFormsSynchronizationContext();
            SynchronizationContext.SetSynchronizationContext(documentThread);
            LordaTia.ThisDocument thisDocument = Start(word, path);
            Console.WriteLine("PowerPad open on " + path + "; RenleDor service at " + LordaTia.ThisDocument.ServiceAddress);
            SendOrPostCallback stop = state => System.Windows.Forms.Application.ExitThread();
            Console.CancelKeyPress += (s, e) => { e.Cancel = true; documentThread.Post(stop, null); };
            // A line on standard input stops it too; at the end of the input it waits for Ctrl+C.
            new Thread(() => { if (Console.In.ReadLine() != null) documentThread.Post(stop, null); }) { IsBackground = true }.Start();
            System.Windows.Forms.Application.Run();
            thisDocument.RunShutdown();
            word.ActiveDocument.SaveAs2(path);
            Console.WriteLine("saved " + path + (word.Visible ? "; Word visible" : "; Word hidden"));
        }
    }
}
