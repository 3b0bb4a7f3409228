using System.Windows.Forms;
using System.Xml.Serialization;
using System.Diagnostics;
using System.Security.AccessControl;
using Microsoft.Office.Tools.Word;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.Word;
using System.IO.Packaging;
using System.Management;


namespace LordaTia
{
    [System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")]
    [System.Diagnostics.DebuggerNonUserCode]
    internal sealed class ThisRibbonCollection : Microsoft.Office.Tools.Ribbon.RibbonCollectionBase
    {
        internal ThisRibbonCollection(Microsoft.Office.Tools.Ribbon.RibbonFactory factory) : base(factory)
        {
        }

        internal PowerPadRibbon PowerPadRibbon
        {
            get { return this.GetRibbon<PowerPadRibbon>(); }
        }
    }
}
