namespace LordaTia
{
    /// <summary>The generated half of the document class: made by the runtime, which then runs its Startup.</summary>
    public partial class ThisDocument : Microsoft.Office.Tools.Word.DocumentBase
    {
        public ThisDocument(Microsoft.Office.Tools.Word.Factory factory) : base(factory)
        {
            Globals.Factory = factory;
            Globals.ThisDocument = this;
        }

        protected override void InternalStartup()
        {
            this.Startup += new System.EventHandler(ThisDocument_Startup);
            this.Shutdown += new System.EventHandler(ThisDocument_Shutdown);
        }
    }
}
