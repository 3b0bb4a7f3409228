using System;
using System.Reflection;
using Word = Microsoft.Office.Interop.Word;

namespace LordaTia
{
    /// <summary>
    /// Static access to Word's selection, fetched once and shared by every caller.
    /// </summary>
    class Selection
    {
        //INSTANCE VARIABLE
        private static Word.Selection selection;
        /// <summary>
        /// goToEndOfDocument does nothing until this is true.
        /// </summary>
        public static bool safeExport = false;

        //CONSTRUCTOR
        public Selection()
        {
            createSelection();
        }

        //CREATES THE SELECTION ONLY IF ITS NULL
        private static void createSelection()
        {
            if (selection == null)
            {
                // Fetched once. Every later call returns the same Selection object.
                selection = Globals.ThisDocument.Application.Selection;
            }
        }

        /// <summary>
        /// Places the selection at the end of the document
        /// Working, tested
        /// </summary>
        public static void goToEndOfDocument()
        {
            createSelection();

            if (selection != null && safeExport)
            {
                Word.Range rang = Globals.ThisDocument.Application.ActiveDocument.Content;
                // Setting Start to the end of the content collapses the selection there.
                selection.Start = rang.End;  //Sets the point at the end of the document
                selection.TypeParagraph();   //Adds a paragraph at the location of the cursor
            }
        }

        //Accessor
        public static Word.Selection GetSelection()
        {

            createSelection();
            return selection;
        }

        public static Word.Selection get()
        {
            return GetSelection();
        }

        /// <summary>
        /// Hides Word and stops screen redraws during bulk output. The caller must pass true
        /// afterwards to show Word again.
        /// </summary>
        public static void wordVisible(bool on)
        {
            Globals.ThisDocument.Application.ScreenUpdating = on;
            Globals.ThisDocument.Application.Visible = on;
        }

        public static void insertPictureIntoTable()
        {
            createSelection();
            selection.ClearFormatting();
            selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter;
            Word.Tables tables = Globals.ThisDocument.Application.ActiveDocument.Tables;
            Word.Range tRange = selection.Range;
            // A 1x1 table at the cursor, so the picture chosen in the dialog goes into its cell.
            tables.Add(tRange, 1, 1, Missing.Value, Missing.Value);
            Word.Dialog dialog = Globals.ThisDocument.Application.Dialogs[Word.WdWordDialog.wdDialogInsertPicture];
            dialog.Show(Missing.Value);
        }

        /// <summary>
        /// wrapper method of this.typeParagraph()
        /// </summary>
        /// <param name="numberParagraphs">(int) the number of paragraphs inserted</param>
        
        public static void paragraph(int numberParagraphs = 1)
        {
            createSelection();
            // Zero or a negative count inserts nothing.
            for (int i = 0; i < numberParagraphs; i++)
            {
                selection.TypeParagraph();
            }
        }
    }
}
