using System.IO;
using Word = Microsoft.Office.Interop.Word;

namespace LordaTia
{
    /// <summary>The company logo: a picture in the page header, its file kept in the registry.</summary>
    class Logo
    {
        /// <summary>
        /// Puts the logo into the page header in place of the one there: the picture file that the
        /// RenleDor program stored in the registry.
        /// </summary>
        public static void changeLogo(bool askUser)
        {
            string path = Registry.getRegistryValue("Settings08", "Logo", "");
            if (!File.Exists(path))
            {
                return;
            }
            Word.Range header = Globals.ThisDocument.Application.Selection.HeaderFooter.Range;
            Word.InlineShapes pictures = header.InlineShapes;
            if (pictures.Count > 0)
            {
                pictures[1].Delete();
            }
            header.InlineShapes.AddPicture(path);
        }
    }
}
