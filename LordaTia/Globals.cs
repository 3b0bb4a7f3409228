/*
 * Holds the document and the Word tools factory as static values that can each be assigned only
 * once, and builds the ribbon collection from that factory on first use, so Factory must be set
 * before Ribbons is read.
 */
namespace LordaTia
{
    using System;

    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute(), global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "12.0.0.0"), global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal sealed partial class Globals
    {
        /// <summary>
        /// The private constructor leaves the static members as the only way in.
        /// </summary>
        private Globals()
        {
        }

        internal static ThisDocument ThisDocument
        {
            get
            {
                return _ThisDocument;
            }
            set
            {
                // The first assignment wins, and any later one, even of the same object, throws
                // NotSupportedException.
                if ((_ThisDocument == null))
                {
                    _ThisDocument = value;
                    return;
                }
                throw new System.NotSupportedException();
            }
        }

        internal static Microsoft.Office.Tools.Word.Factory Factory
        {
            get
            {
                return _factory;
            }
            set
            {
                if ((_factory == null))
                {
                    _factory = value;
                    return;
                }
                throw new System.NotSupportedException();
            }
        }

        internal static ThisRibbonCollection Ribbons
        {
            get
            {
                if ((_ThisRibbonCollection == null))
                {
                    // Built once, on the first read, from the factory's ribbon factory. If the
                    // factory is still null, this line throws NullReferenceException.
                    _ThisRibbonCollection = new ThisRibbonCollection(_factory.GetRibbonFactory());
                }
                return _ThisRibbonCollection;
            }
        }
    }
}
