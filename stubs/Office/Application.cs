// Stand-in for Word's application object (Microsoft.Office.Interop.Word): the members that
// LordaTia calls. It shows nothing: Visible and ScreenUpdating are only kept, and its dialogs ask
// nothing, answering as if cancelled.
using System.Collections.Generic;

namespace Microsoft.Office.Interop.Word
{
    public class Application
    {
        private Document active;

        public Application()
        {
            Documents = new Documents(this);
            Dialogs = new Dialogs();
            ActiveWindow = new Window(this);
            Browser = new Browser(this);
            // Visible starts true here, whereas Word started through automation stays hidden until
            // Visible is set.
            Visible = true;
            ScreenUpdating = true;
        }

        public Documents Documents { get; private set; }
        public Dialogs Dialogs { get; private set; }
        public Window ActiveWindow { get; private set; }
        public Browser Browser { get; private set; }
        public bool Visible { get; set; }
        public bool ScreenUpdating { get; set; }
        public Selection Selection { get; private set; }

        public Document ActiveDocument
        {
            get
            {
                if (active == null)
                    throw new System.Runtime.InteropServices.COMException("This command is not available because no document is open.");
                return active;
            }
        }

        internal void Activate(Document document)
        {
            active = document;
            if (document == null)
                return;
            // Word has one selection, which follows the active document.
            if (Selection == null)
                Selection = new Selection(document.Main);
            ActiveWindow.View.SeekView = WdSeekView.wdSeekMainDocument;
        }
    }

    public class Dialogs
    {
        public Dialog this[WdWordDialog type] { get { return new Dialog(type); } }
    }

    /// <summary>A built-in dialog. Nobody answers it here, so Show returns as if cancelled (0).</summary>
    public class Dialog
    {
        internal Dialog(WdWordDialog type)
        {
            Type = type;
        }

        public WdWordDialog Type { get; private set; }

        public int Show(object TimeOut = null)
        {
            return 0;
        }
    }

    public class Window
    {
        internal Window(Application application)
        {
            View = new View(application);
        }

        public View View { get; private set; }
    }

    /// <summary>Which story the selection works in: the main text or the page header.</summary>
    public class View
    {
        private readonly Application application;
        private WdSeekView seekView;

        internal View(Application application)
        {
            this.application = application;
        }

        public WdSeekView SeekView
        {
            get { return seekView; }
            set
            {
                seekView = value;
                Document document = application.ActiveDocument;
                // Any SeekView other than the main document lands in the header, whereas Word goes
                // to the footer or other story asked for.
                application.Selection.MoveTo(value == WdSeekView.wdSeekMainDocument ? document.Main : document.Header);
            }
        }
    }

    /// <summary>
    /// Browses the document. The text here is not laid out in pages, so the whole document is one
    /// page and the next page starts at its end.
    /// </summary>
    public class Browser
    {
        private readonly Application application;

        internal Browser(Application application)
        {
            this.application = application;
        }

        public WdBrowseTarget Target { get; set; }

        /// <summary>
        /// Target is ignored: Next always goes to the end of the main text, whereas Word moves to
        /// the next item of the Target kind.
        /// </summary>
        public void Next()
        {
            Selection selection = application.Selection;
            selection.MoveTo(application.ActiveDocument.Main);
            selection.Start = selection.End = application.ActiveDocument.Main.Length;
        }
    }

    public class HeaderFooter
    {
        private readonly Story story;

        internal HeaderFooter(Story story)
        {
            this.story = story;
        }

        public Range Range { get { return new Range(story, 0, story.Length); } }
    }

    public enum WdRulerStyle { wdAdjustNone, wdAdjustProportional, wdAdjustFirstColumn, wdAdjustSameWidth }
    public enum WdLineStyle { wdLineStyleNone, wdLineStyleSingle }
    public enum WdFindWrap { wdFindStop, wdFindContinue, wdFindAsk }
    public enum WdReplace { wdReplaceNone, wdReplaceOne, wdReplaceAll }
    public enum WdCollapseDirection { wdCollapseEnd = 0, wdCollapseStart = 1 }
    public enum WdParagraphAlignment { wdAlignParagraphLeft, wdAlignParagraphCenter, wdAlignParagraphRight, wdAlignParagraphJustify }
    public enum WdAutoFitBehavior { wdAutoFitFixed, wdAutoFitContent, wdAutoFitWindow }
    public enum WdWordDialog { wdDialogInsertPicture = 163, wdDialogFileSaveAs = 84 }
    public enum WdSaveOptions { wdDoNotSaveChanges = 0, wdSaveChanges = -1, wdPromptToSaveChanges = -2 }
    public enum WdSaveFormat { wdFormatDocumentDefault = 16 }
    public enum WdLineEndingType { wdCRLF = 0 }
    public enum WdCompatibilityMode { wdCurrent = 65535 }
    public enum WdColor { wdColorAutomatic = -16777216, wdColorGray05 = 15987699, wdColorGray = 8421504 }
    public enum WdCellVerticalAlignment { wdCellAlignVerticalTop, wdCellAlignVerticalCenter, wdCellAlignVerticalBottom }
    public enum WdBorderType { wdBorderTop = -1, wdBorderLeft = -2, wdBorderBottom = -3, wdBorderRight = -4, wdBorderHorizontal = -5, wdBorderVertical = -6 }
    public enum WdBrowseTarget { wdBrowsePage = 1 }
    public enum WdSeekView { wdSeekMainDocument = 0, wdSeekCurrentPageHeader = 9 }
}
