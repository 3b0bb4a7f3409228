using System.IO;

namespace LordaTia
{
    /// <summary>Puts pictures into the document at the cursor.</summary>
    class Image
    {
        /// <summary>The RenleDor program's picture file: "BMPFILE" and the image number, in the RenleDor data folder.</summary>
        public static string filePath(string imageNumber)
        {
            return Path.Combine(ReadWrite.PROG_DATA, "RenleDor\\BMPFILE" + imageNumber + ".BMP");
        }

        /// <summary>Adds the picture at the cursor and moves the cursor past it.</summary>
        public void addImage(string path)
        {
            Microsoft.Office.Interop.Word.Selection selection = Selection.get();
            selection.Range.InlineShapes.AddPicture(path);
            selection.Start = selection.Start + 1;
        }

        /// <summary>Adds each picture of a '|'-separated list that exists, each in its own paragraph.</summary>
        public void addImages(string paths)
        {
            foreach (string path in paths.Split('|'))
            {
                if (File.Exists(path.Trim()))
                {
                    addImage(path.Trim());
                    Selection.paragraph(1);
                }
            }
        }
    }
}
