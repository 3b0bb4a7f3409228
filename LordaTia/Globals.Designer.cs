namespace LordaTia
{
    internal sealed partial class Globals
    {
        private static ThisDocument _ThisDocument;
        private static Microsoft.Office.Tools.Word.Factory _factory;
        private static ThisRibbonCollection _ThisRibbonCollection;
    }
}
