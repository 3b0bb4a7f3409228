// Part of the Word stand-in: the readable text form in which SaveAs2 writes a document and from
// which Documents.Open reads it back.
//
//   PowerPad document
//   property NAME: value          one line for each custom document property
//   header:                       then the header's paragraphs
//   body:                         then the main text's paragraphs
//
// A paragraph is one line. A change of format is written «b i sup sub hidden font=NAME
// size=N» before the text it applies to («» for the plain format); a paragraph's style and
// alignment are written «style=NAME align=center» at the start of its line. A picture is
// «picture=PATH», a field «field=CODE|RESULT». A table is written as
//   «table widths=W1;W2;... borders=Top,Left,...»
//   | cell | cell |                one line a row; a cell's paragraph marks are written ¶
//   «/table»
// where a cell may start with «span=N» (merged across N columns), «shade=COLOR» and
// «valign=ALIGNMENT», and a cell merged down from the row above is written «merged».
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace Microsoft.Office.Interop.Word
{
    internal static class DocumentText
    {
        private const string Heading = "PowerPad document";

        public static string Write(Document document)
        {
            var sb = new StringBuilder(Heading + "\n");
            foreach (DocumentProperty p in document.Properties.List)
                sb.Append("property " + p.Name + ": " + p.Value + "\n");
            sb.Append("header:\n");
            WriteStory(sb, document.Header);
            sb.Append("body:\n");
            WriteStory(sb, document.Main);
            return sb.ToString();
        }

        private static string FormatTag(CharFormat f)
        {
            var parts = new List<string>();
            if (f.Bold != 0) parts.Add("b");
            if (f.Italic != 0) parts.Add("i");
            if (f.Superscript != 0) parts.Add("sup");
            if (f.Subscript != 0) parts.Add("sub");
            if (f.Hidden != 0) parts.Add("hidden");
            if (f.Name != new CharFormat().Name) parts.Add("font=" + f.Name.Replace(' ', '_'));
            if (f.Size != new CharFormat().Size) parts.Add("size=" + f.Size.ToString(CultureInfo.InvariantCulture));
            return "«" + string.Join(" ", parts) + "»";
        }

        private static string ParagraphTag(CharFormat f)
        {
            var parts = new List<string>();
            if (f.Style != "Normal") parts.Add("style=" + f.Style.Replace(' ', '_'));
            if (f.Alignment != WdParagraphAlignment.wdAlignParagraphLeft) parts.Add("align=" + f.Alignment.ToString().Substring(16).ToLower());
            return parts.Count == 0 ? "" : "«" + string.Join(" ", parts) + "»";
        }

        /// <summary>Writes characters up to a table's start or the end, as paragraphs, or a cell's text on one line.</summary>
        private static void WriteRun(StringBuilder sb, List<Ch> chars, bool inCell)
        {
            CharFormat current = new CharFormat();
            bool lineStart = true;
            foreach (Ch ch in chars)
            {
                if (lineStart && !inCell)
                    sb.Append(ParagraphTag(ch.F));
                lineStart = false;
                if (!ch.F.SameAs(current))
                {
                    sb.Append(FormatTag(ch.F));
                    current = ch.F;
                }
                if (ch.Mark == Mark.Picture)
                    sb.Append("«picture=" + ch.Picture + "»");
                else if (ch.Mark == Mark.Field)
                    sb.Append("«field=" + ch.Field.Code + "|" + ch.Field.Result + "»");
                else if (ch.C == '\r')
                {
                    sb.Append(inCell ? "¶" : "\n");
                    lineStart = true;
                }
                else
                    sb.Append(ch.C);
            }
        }

        private static void WriteStory(StringBuilder sb, Story story)
        {
            var run = new List<Ch>();
            for (int i = 0; i < story.Length; i++)
            {
                Ch ch = story.Chars[i];
                if (ch.Mark != Mark.TableStart)
                {
                    run.Add(ch);
                    continue;
                }
                WriteRun(sb, run, false);
                run.Clear();
                if (sb[sb.Length - 1] != '\n')
                    sb.Append("\n");
                Table table = ch.Table;
                sb.Append("«table widths=" + string.Join(";", table.ColumnWidths.Select(w => w.ToString(CultureInfo.InvariantCulture)))
                    + " borders=" + string.Join(",", table.borders.Where(b => b.Value.LineStyle != WdLineStyle.wdLineStyleNone).Select(b => b.Key.ToString().Substring(8))) + "»\n");
                List<List<int>> marks = table.Marks();
                foreach (List<int> row in marks)
                {
                    sb.Append("|");
                    foreach (int mark in row.Take(row.Count - 1))
                    {
                        Ch end = story.Chars[mark];
                        sb.Append(" ");
                        if (end.Cont)
                            sb.Append("«merged»");
                        else
                        {
                            Cell cell = end.Cell;
                            if (cell.ColumnSpan > 1) sb.Append("«span=" + cell.ColumnSpan + "»");
                            if (cell.Shading.BackgroundPatternColor != WdColor.wdColorAutomatic) sb.Append("«shade=" + cell.Shading.BackgroundPatternColor.ToString().Substring(7) + "»");
                            if (cell.VerticalAlignment != WdCellVerticalAlignment.wdCellAlignVerticalTop) sb.Append("«valign=" + cell.VerticalAlignment.ToString().Substring(19).ToLower() + "»");
                            List<Ch> text = story.Chars.Skip(table.SegmentStart(mark)).Take(mark - table.SegmentStart(mark)).ToList();
                            if (text.Count > 0)
                                sb.Append(ParagraphTag(text[0].F));
                            WriteRun(sb, text, true);
                        }
                        sb.Append(" |");
                    }
                    sb.Append("\n");
                }
                sb.Append("«/table»\n");
                i = marks.Last().Last();
            }
            WriteRun(sb, run, false);
            if (sb[sb.Length - 1] != '\n')
                sb.Append("\n");
        }

        public static void Read(Document document, string text)
        {
            string[] lines = text.Replace("\r\n", "\n").Split('\n');
            if (lines[0] != Heading)
                throw new System.Runtime.InteropServices.COMException("The file is not a PowerPad document.");
            int i = 1;
            for (; i < lines.Length && lines[i].StartsWith("property "); i++)
            {
                int colon = lines[i].IndexOf(": ");
                document.Properties.Add(lines[i].Substring(9, colon - 9), false, null, lines[i].Substring(colon + 2), null);
            }
            int body = Array.IndexOf(lines, "body:", i);
            ReadStory(document.Header, lines.Skip(i + 1).Take(body - i - 1).ToList());
            List<string> rest = lines.Skip(body + 1).ToList();
            if (rest.Count > 0 && rest[rest.Count - 1] == "")
                rest.RemoveAt(rest.Count - 1);
            ReadStory(document.Main, rest);
        }

        private static readonly Regex Tag = new Regex("«([^»]*)»");

        /// <summary>Reads a line's text and tags into characters.</summary>
        private static List<Ch> ReadRun(Story story, string line, CharFormat paragraph, bool inCell)
        {
            var chars = new List<Ch>();
            CharFormat current = paragraph.Clone();
            int at = 0;
            foreach (Match m in Tag.Matches(line))
            {
                AddText(chars, line.Substring(at, m.Index - at), current, inCell);
                at = m.Index + m.Length;
                string tag = m.Groups[1].Value;
                if (tag.StartsWith("picture="))
                    chars.Add(new Ch { C = '/', F = current.Clone(), Mark = Mark.Picture, Picture = tag.Substring(8) });
                else if (tag.StartsWith("field="))
                {
                    string[] parts = tag.Substring(6).Split(new[] { '|' }, 2);
                    chars.Add(new Ch { C = ' ', F = current.Clone(), Mark = Mark.Field, Field = new Field { Story = story, Code = parts[0], Result = parts.Length > 1 ? parts[1] : "" } });
                }
                else if (tag.StartsWith("style=") || tag.StartsWith("align="))
                {
                    ReadTag(paragraph, tag);
                    ReadTag(current, tag);
                }
                else
                {
                    current = new CharFormat { Style = paragraph.Style, Alignment = paragraph.Alignment };
                    ReadTag(current, tag);
                }
            }
            AddText(chars, line.Substring(at), current, inCell);
            return chars;
        }

        private static void AddText(List<Ch> chars, string text, CharFormat format, bool inCell)
        {
            foreach (char c in text)
                chars.Add(new Ch { C = inCell && c == '¶' ? '\r' : c, F = format.Clone() });
        }

        private static void ReadTag(CharFormat f, string tag)
        {
            foreach (string part in tag.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string[] kv = part.Split(new[] { '=' }, 2);
                switch (kv[0])
                {
                    case "b": f.Bold = 1; break;
                    case "i": f.Italic = 1; break;
                    case "sup": f.Superscript = 1; break;
                    case "sub": f.Subscript = 1; break;
                    case "hidden": f.Hidden = 1; break;
                    case "font": f.Name = kv[1].Replace('_', ' '); break;
                    case "size": f.Size = float.Parse(kv[1], CultureInfo.InvariantCulture); break;
                    case "style": f.Style = kv[1].Replace('_', ' '); break;
                    case "align": f.Alignment = (WdParagraphAlignment)Enum.Parse(typeof(WdParagraphAlignment), "wdAlignParagraph" + kv[1], true); break;
                }
            }
        }

        private static void ReadStory(Story story, List<string> lines)
        {
            for (int i = 0; i < lines.Count; i++)
            {
                if (lines[i].StartsWith("«table "))
                {
                    int end = lines.IndexOf("«/table»", i);
                    ReadTable(story, lines[i], lines.Skip(i + 1).Take(end - i - 1).ToList());
                    i = end;
                    continue;
                }
                CharFormat paragraph = new CharFormat();
                story.Chars.AddRange(ReadRun(story, lines[i], paragraph, false));
                if (i < lines.Count - 1 && !lines[i + 1].StartsWith("«table "))
                    story.Chars.Add(new Ch { C = '\r', F = story.FormatAt(story.Length).Clone() });
            }
        }

        private static void ReadTable(Story story, string head, List<string> rows)
        {
            Match widths = Regex.Match(head, "widths=([^ »]*)");
            List<float> columnWidths = widths.Groups[1].Value.Split(';').Select(w => float.Parse(w, CultureInfo.InvariantCulture)).ToList();
            Table table = new Table(story, columnWidths.Count, rows.Count, new CharFormat());
            table.ColumnWidths.Clear();
            table.ColumnWidths.AddRange(columnWidths);
            Match borders = Regex.Match(head, "borders=([^ »]*)");
            foreach (string b in borders.Groups[1].Value.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
                table.Borders[(WdBorderType)Enum.Parse(typeof(WdBorderType), "wdBorder" + b)].LineStyle = WdLineStyle.wdLineStyleSingle;
            var chars = new List<Ch> { table.StartMark };
            for (int r = 0; r < rows.Count; r++)
            {
                string[] cells = rows[r].Trim().Trim('|').Split(new[] { " | " }, StringSplitOptions.None).Select(c => c.Trim()).ToArray();
                int column = 0;
                foreach (string cellText in cells)
                {
                    if (cellText == "«merged»")
                    {
                        Cell above = table.Grid[r - 1][column];
                        for (int c = above.Left; c <= above.Right; c++)
                            table.Grid[r][c] = above;
                        chars.Add(table.EndMark(above, true));
                        column = above.Right + 1;
                        continue;
                    }
                    Cell cell = table.Grid[r][column];
                    Match span = Regex.Match(cellText, "«span=(\\d+)»");
                    int columns = span.Success ? int.Parse(span.Groups[1].Value) : 1;
                    for (int c = column; c < column + columns; c++)
                        table.Grid[r][c] = cell;
                    Match shade = Regex.Match(cellText, "«shade=(\\w+)»");
                    if (shade.Success)
                        cell.Shading.BackgroundPatternColor = (WdColor)Enum.Parse(typeof(WdColor), "wdColor" + shade.Groups[1].Value);
                    Match valign = Regex.Match(cellText, "«valign=(\\w+)»");
                    if (valign.Success)
                        cell.VerticalAlignment = (WdCellVerticalAlignment)Enum.Parse(typeof(WdCellVerticalAlignment), "wdCellAlignVertical" + valign.Groups[1].Value, true);
                    string text = Regex.Replace(cellText, "«(span|shade|valign)=[^»]*»", "");
                    CharFormat paragraph = new CharFormat();
                    chars.AddRange(ReadRun(story, text, paragraph, true));
                    chars.Add(table.EndMark(cell, false));
                    column += columns;
                }
                chars.Add(table.RowEndMark());
            }
            story.Chars.AddRange(chars);
        }
    }
}
