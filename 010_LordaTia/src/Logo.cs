using System.IO;
using System.Windows.Forms;
using Word = Microsoft.Office.Interop.Word;

namespace LordaTia
{
    /// <summary>The company logo: a picture in the page header, its file kept in the registry.</summary>
    class Logo
    {
        /// <summary>
        /// Puts the logo into the page header in place of the one there. With useStored the
        /// stored file is used; otherwise the user chooses a picture, which is then stored.
        /// </summary>
        public static void changeLogo(bool useStored)
        {
            string path = Registry.getRegistryValue("Settings08", "Logo", "");
            if (!useStored)
            {
                using (OpenFileDialog dialog = new OpenFileDialog())
                {
                    dialog.Filter = "Pictures (*.bmp;*.png;*.jpg)|*.bmp;*.png;*.jpg|All files (*.*)|*.*";
                    if (dialog.ShowDialog() != DialogResult.OK)
                    {
                        return;
                    }
                    path = dialog.FileName;
                }
                new Registry().setRegistryValue("Settings08", "Logo", path);
            }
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
