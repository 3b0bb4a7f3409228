// Stand-in for Office core (Microsoft.Office.Core) and the VSTO runtime
// (Microsoft.Office.Tools.Word, Microsoft.Office.Tools.Ribbon): the members that LordaTia calls.
// The host creates a document customization with a Factory over Word's application and the
// opened document, then runs its Startup and, at the end, its Shutdown, as the VSTO runtime does.
using System;
using System.Collections.Generic;

namespace Microsoft.Office.Core
{
    public enum MsoEncoding { msoEncodingAutoDetect = 50001 }
    public enum MsoDocProperties { msoPropertyTypeNumber = 1, msoPropertyTypeBoolean = 2, msoPropertyTypeDate = 3, msoPropertyTypeString = 4, msoPropertyTypeFloat = 5 }
}

namespace Microsoft.Office.Tools.Ribbon
{
    public class RibbonFactory
    {
    }

    /// <summary>A ribbon of the customization.</summary>
    public abstract class RibbonBase
    {
        protected RibbonBase(RibbonFactory factory)
        {
            Factory = factory;
        }

        public RibbonFactory Factory { get; private set; }
    }

    /// <summary>The customization's ribbons, each made once when first asked for.</summary>
    public abstract class RibbonCollectionBase
    {
        private readonly RibbonFactory factory;
        private readonly Dictionary<Type, RibbonBase> ribbons = new Dictionary<Type, RibbonBase>();

        protected RibbonCollectionBase(RibbonFactory factory)
        {
            this.factory = factory;
        }

        protected T GetRibbon<T>() where T : RibbonBase
        {
            RibbonBase ribbon;
            if (!ribbons.TryGetValue(typeof(T), out ribbon))
                ribbons[typeof(T)] = ribbon = (T)Activator.CreateInstance(typeof(T), factory);
            return (T)ribbon;
        }
    }
}

namespace Microsoft.Office.Tools.Word
{
    /// <summary>What the runtime hands a customization: Word's application and the document it customizes.</summary>
    public class Factory
    {
        private readonly Ribbon.RibbonFactory ribbonFactory = new Ribbon.RibbonFactory();

        public Factory(global::Microsoft.Office.Interop.Word.Application application, global::Microsoft.Office.Interop.Word.Document document)
        {
            Application = application;
            Document = document;
        }

        public global::Microsoft.Office.Interop.Word.Application Application { get; private set; }
        public global::Microsoft.Office.Interop.Word.Document Document { get; private set; }

        public Ribbon.RibbonFactory GetRibbonFactory()
        {
            return ribbonFactory;
        }
    }

    /// <summary>A document customization: the document's members, and the Startup and Shutdown the runtime raises.</summary>
    public abstract class DocumentBase
    {
        private readonly global::Microsoft.Office.Interop.Word.Document document;

        protected DocumentBase(Factory factory)
        {
            Application = factory.Application;
            document = factory.Document;
        }

        public global::Microsoft.Office.Interop.Word.Application Application { get; private set; }
        public string FullName { get { return document.FullName; } }
        public string Name { get { return document.Name; } }
        public int SaveFormat { get { return document.SaveFormat; } }

        public event EventHandler Startup;
        public event EventHandler Shutdown;

        public void SaveAs2(ref object FileName, ref object FileFormat, ref object LockComments, ref object Password,
            ref object AddToRecentFiles, ref object WritePassword, ref object ReadOnlyRecommended, ref object EmbedTrueTypeFonts,
            ref object SaveNativePictureFormat, ref object SaveFormsData, ref object SaveAsAOCELetter, ref object Encoding,
            ref object InsertLineBreaks, ref object AllowSubstitutions, ref object LineEnding, ref object AddBiDiMarks,
            ref object CompatibilityMode)
        {
            document.SaveAs2(ref FileName, ref FileFormat, ref LockComments, ref Password, ref AddToRecentFiles, ref WritePassword,
                ref ReadOnlyRecommended, ref EmbedTrueTypeFonts, ref SaveNativePictureFormat, ref SaveFormsData, ref SaveAsAOCELetter,
                ref Encoding, ref InsertLineBreaks, ref AllowSubstitutions, ref LineEnding, ref AddBiDiMarks, ref CompatibilityMode);
        }

        public void Close(ref object SaveChanges, ref object OriginalFormat, ref object RouteDocument)
        {
            document.Close(ref SaveChanges, ref OriginalFormat, ref RouteDocument);
        }

        /// <summary>Wires the customization's handlers, as its generated code does.</summary>
        protected abstract void InternalStartup();

        /// <summary>Called by the runtime once the document is open.</summary>
        public void RunStartup()
        {
            InternalStartup();
            if (Startup != null)
                Startup(this, EventArgs.Empty);
        }

        /// <summary>Called by the runtime before the document closes.</summary>
        public void RunShutdown()
        {
            if (Shutdown != null)
                Shutdown(this, EventArgs.Empty);
        }
    }
}
