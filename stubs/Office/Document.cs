// Stand-in for Word's object model (Microsoft.Office.Interop.Word), which cannot be had here: the
// members that LordaTia calls, over a real document kept in memory. A story is a run of
// characters, each with its own format; a table lives in the text as Word keeps it, each cell's
// text followed by an end-of-cell mark and each row by an end-of-row mark, with the table's
// shape (rows, cells, merges, widths, borders, shading) kept beside it.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Microsoft.Office.Interop.Word
{
    /// <summary>A character's format: font, paragraph style and alignment.</summary>
    public class CharFormat
    {
        public int Bold, Italic, Superscript, Subscript, Hidden;
        public string Name = "Times New Roman";
        public float Size = 12;
        public string Style = "Normal";
        public WdParagraphAlignment Alignment = WdParagraphAlignment.wdAlignParagraphLeft;

        public CharFormat Clone()
        {
            return (CharFormat)MemberwiseClone();
        }

        internal bool SameAs(CharFormat f)
        {
            return Bold == f.Bold && Italic == f.Italic && Superscript == f.Superscript && Subscript == f.Subscript
                && Hidden == f.Hidden && Name == f.Name && Size == f.Size;
        }
    }

    internal enum Mark { None, TableStart, CellEnd, RowEnd, Picture, Field }

    /// <summary>One character of a story, or a mark: a table's start, a cell's or a row's end, a picture or a field.</summary>
    internal class Ch
    {
        public char C;
        public CharFormat F;
        public Mark Mark;
        public Table Table;
        public Cell Cell;
        public string Picture;
        public Field Field;
        public bool Cont;

        public string Render()
        {
            switch (Mark)
            {
                case Mark.TableStart: return "";
                case Mark.CellEnd:
                case Mark.RowEnd: return "\r\a";
                case Mark.Picture: return "/";
                case Mark.Field: return Field.Result;
                default: return C.ToString();
            }
        }
    }

    /// <summary>A run of text: the document's main text or its page header.</summary>
    public class Story
    {
        internal readonly List<Ch> Chars = new List<Ch>();
        internal readonly Document Document;

        internal Story(Document document)
        {
            Document = document;
        }

        internal int Length { get { return Chars.Count; } }

        /// <summary>
        /// The format of text put in at a position: the font of the text before it, and the
        /// paragraph format of the paragraph it goes into.
        /// </summary>
        internal CharFormat FormatAt(int position)
        {
            position = Math.Min(position, Chars.Count);
            CharFormat format = new CharFormat();
            for (int i = position - 1; i >= 0; i--)
                if (Chars[i].Mark == Mark.None || Chars[i].Mark == Mark.Field || Chars[i].Mark == Mark.Picture)
                {
                    format = Chars[i].F.Clone();
                    break;
                }
            bool paragraphStart = position == 0 || Chars[position - 1].Mark != Mark.None || Chars[position - 1].C == '\r';
            if (paragraphStart)
            {
                bool textFollows = position < Chars.Count && Chars[position].Mark == Mark.None;
                format.Style = textFollows ? Chars[position].F.Style : "Normal";
                format.Alignment = textFollows ? Chars[position].F.Alignment : WdParagraphAlignment.wdAlignParagraphLeft;
            }
            return format;
        }

        /// <summary>Inserts text at a position; line ends become paragraph marks.</summary>
        internal int Insert(int position, string text, CharFormat format)
        {
            text = (text ?? "").Replace("\r\n", "\r").Replace('\n', '\r');
            Chars.InsertRange(position, text.Select(c => new Ch { C = c, F = format.Clone() }));
            return text.Length;
        }

        internal string Render(int start, int end)
        {
            var sb = new StringBuilder();
            for (int i = start; i < end && i < Chars.Count; i++)
                sb.Append(Chars[i].Render());
            return sb.ToString();
        }

        internal int IndexOf(Ch ch)
        {
            return Chars.IndexOf(ch);
        }

        internal IEnumerable<Table> Tables
        {
            get { return Chars.Where(c => c.Mark == Mark.TableStart).Select(c => c.Table); }
        }
    }

    public class Document
    {
        internal readonly Story Main;
        internal readonly Story Header;
        internal readonly DocumentProperties Properties = new DocumentProperties();

        public Document(Application application, string fullName)
        {
            Application = application;
            Main = new Story(this);
            Header = new Story(this);
            FullName = fullName;
        }

        public Application Application { get; private set; }
        public string FullName { get; internal set; }
        public string Name { get { return System.IO.Path.GetFileName(FullName); } }
        public bool Saved { get; internal set; }

        /// <summary>The file format last saved in; Word's default until then.</summary>
        public int SaveFormat { get; private set; } = (int)WdSaveFormat.wdFormatDocumentDefault;

        public object CustomDocumentProperties { get { return Properties; } }

        public Range Content { get { return new Range(Main, 0, Main.Length); } }

        public Range Range(object Start = null, object End = null)
        {
            int start = Start == null || Start == Type.Missing ? 0 : Convert.ToInt32(Start);
            int end = End == null || End == Type.Missing ? Main.Length : Convert.ToInt32(End);
            return new Range(Main, start, end);
        }

        public Range Range(ref object Start, ref object End)
        {
            return Range(Start, End);
        }

        public Tables Tables { get { return new Tables(Main.Tables); } }

        public Fields Fields { get { return new Fields(Main); } }

        public void SaveAs2(ref object FileName, ref object FileFormat, ref object LockComments, ref object Password,
            ref object AddToRecentFiles, ref object WritePassword, ref object ReadOnlyRecommended, ref object EmbedTrueTypeFonts,
            ref object SaveNativePictureFormat, ref object SaveFormsData, ref object SaveAsAOCELetter, ref object Encoding,
            ref object InsertLineBreaks, ref object AllowSubstitutions, ref object LineEnding, ref object AddBiDiMarks,
            ref object CompatibilityMode)
        {
            // Only FileFormat is kept, and only as SaveFormat; the file is still written as text,
            // and every other argument is ignored, whereas Word writes the chosen format and
            // applies them.
            if (FileFormat is int || FileFormat is WdSaveFormat)
                SaveFormat = Convert.ToInt32(FileFormat);
            SaveAs2((string)FileName);
        }

        /// <summary>Writes the document as readable text (see DocumentText) and takes the file's name.</summary>
        public void SaveAs2(string fileName)
        {
            System.IO.File.WriteAllText(fileName, DocumentText.Write(this));
            FullName = System.IO.Path.GetFullPath(fileName);
            Saved = true;
        }

        public void Save()
        {
            // A document never saved is written under its bare name, such as Document1, relative
            // to the current directory, whereas Word shows the Save As dialog.
            SaveAs2(FullName);
        }

        public void Close(ref object SaveChanges, ref object OriginalFormat, ref object RouteDocument)
        {
            // Any other option, wdPromptToSaveChanges or a missing argument included, closes
            // without saving or asking, whereas Word prompts when changes are unsaved.
            if (SaveChanges is WdSaveOptions && (WdSaveOptions)SaveChanges == WdSaveOptions.wdSaveChanges)
                Save();
            Application.Documents.Remove(this);
        }
    }

    public class Documents : IEnumerable<Document>
    {
        private readonly Application application;
        private readonly List<Document> open = new List<Document>();

        internal Documents(Application application)
        {
            this.application = application;
        }

        public int Count { get { return open.Count; } }

        /// <summary>A new empty document, not yet saved: its full name is only its name.</summary>
        public Document Add()
        {
            // The number comes from the count of open documents, so after a close a name can
            // repeat, whereas Word keeps counting up.
            return Activate(new Document(application, "Document" + (open.Count + 1)));
        }

        /// <summary>Opens a document saved by SaveAs2.</summary>
        public Document Open(string fileName)
        {
            Document document = new Document(application, System.IO.Path.GetFullPath(fileName));
            DocumentText.Read(document, System.IO.File.ReadAllText(fileName));
            document.Saved = true;
            return Activate(document);
        }

        public Document Open(ref object FileName, ref object ConfirmConversions, ref object ReadOnly, ref object AddToRecentFiles,
            ref object PasswordDocument, ref object PasswordTemplate, ref object Revert, ref object WritePasswordDocument,
            ref object WritePasswordTemplate, ref object Format, ref object Encoding, ref object Visible, ref object OpenAndRepair,
            ref object DocumentDirection, ref object NoEncodingDialog, ref object XMLTransform)
        {
            // Only FileName is used; ReadOnly, Visible, passwords, format and the rest are
            // ignored, whereas Word applies them.
            return Open((string)FileName);
        }

        internal void Remove(Document document)
        {
            open.Remove(document);
            if (application.ActiveDocument == document)
                application.Activate(open.LastOrDefault());
        }

        private Document Activate(Document document)
        {
            open.Add(document);
            application.Activate(document);
            return document;
        }

        public IEnumerator<Document> GetEnumerator() { return open.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>Custom document properties, reached by name.</summary>
    public class DocumentProperties : IEnumerable<DocumentProperty>
    {
        internal readonly List<DocumentProperty> List = new List<DocumentProperty>();

        public DocumentProperty this[string name]
        {
            get { return List.First(p => p.Name == name); }
        }

        public DocumentProperty Add(string Name, bool LinkToContent, object Type, object Value, object LinkSource)
        {
            // LinkToContent, Type and LinkSource are ignored and Value is kept as given, whereas
            // Word stores it as the named type.
            var property = new DocumentProperty(this, Name, Value);
            List.Add(property);
            return property;
        }

        public int Count { get { return List.Count; } }

        public IEnumerator<DocumentProperty> GetEnumerator() { return List.ToList().GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class DocumentProperty
    {
        private readonly DocumentProperties owner;

        internal DocumentProperty(DocumentProperties owner, string name, object value)
        {
            this.owner = owner;
            Name = name;
            Value = value;
        }

        public string Name { get; private set; }
        public object Value { get; set; }

        public void Delete()
        {
            owner.List.Remove(this);
        }
    }

    /// <summary>A field in a story; a DOCPROPERTY field shows the named document property.</summary>
    public class Field
    {
        internal Story Story;
        public string Code { get; internal set; }
        public string Result { get; internal set; }

        public void Update()
        {
            string[] words = Code.Trim().Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            // Only DOCPROPERTY fields are recomputed; other fields keep their stored result,
            // whereas Word updates every kind.
            if (words.Length > 1 && words[0] == "DOCPROPERTY")
            {
                DocumentProperty property = Story.Document.Properties.List.FirstOrDefault(p => p.Name == words[1]);
                Result = property == null ? "Error! Unknown document property name." : Convert.ToString(property.Value);
            }
        }
    }

    public class Fields : IEnumerable<Field>
    {
        private readonly List<Field> fields;

        internal Fields(Story story)
        {
            fields = story.Chars.Where(c => c.Mark == Mark.Field).Select(c => c.Field).ToList();
        }

        public int Count { get { return fields.Count; } }

        public int Update()
        {
            fields.ForEach(f => f.Update());
            // Always 0 here, even for an unknown property name, whereas Word returns the index of
            // the first field that failed.
            return 0;
        }

        public IEnumerator<Field> GetEnumerator() { return fields.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
