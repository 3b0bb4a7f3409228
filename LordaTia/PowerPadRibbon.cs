namespace LordaTia
{
    /// <summary>The PowerPad ribbon of the document.</summary>
    internal partial class PowerPadRibbon : Microsoft.Office.Tools.Ribbon.RibbonBase
    {
        public PowerPadRibbon(Microsoft.Office.Tools.Ribbon.RibbonFactory factory) : base(factory)
        {
        }
    }
}
