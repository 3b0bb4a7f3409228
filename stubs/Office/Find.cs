// Stand-in for Word's Find and Replace (Microsoft.Office.Interop.Word): finds text in a story,
// from the range on (wrapping to the start when asked), and replaces one match or all of them,
// giving the replacement any font set on Replacement.Font. In the text to find and the
// replacement, "^^" is a caret, "^p" a paragraph mark and "^t" a tab, as in Word.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Microsoft.Office.Interop.Word
{
    public class Find
    {
        private readonly Range range;

        internal Find(Range range)
        {
            this.range = range;
            Replacement = new Replacement();
            Forward = true;
        }

        public string Text { get; set; }
        public Replacement Replacement { get; private set; }
        public bool Forward { get; set; }
        public WdFindWrap Wrap { get; set; }

        internal static string Unescape(string text)
        {
            // Only ^^, ^p and ^t are translated here; Word also reads other codes such as ^l for a
            // manual line break, which this stub leaves as plain text.
            return (text ?? "").Replace("^^", "\u0001").Replace("^p", "\r").Replace("^t", "\t").Replace("\u0001", "^");
        }

        /// <summary>The position of the next match at or after a position, or -1.</summary>
        private int Next(string pattern, int from)
        {
            List<Ch> chars = range.Story.Chars;
            for (int i = from; i + pattern.Length <= chars.Count; i++)
            {
                int k = 0;
                while (k < pattern.Length && chars[i + k].Mark == Mark.None && chars[i + k].C == pattern[k])
                    k++;
                if (k == pattern.Length)
                    return i;
            }
            return -1;
        }

        private int ReplaceAt(int at, int length)
        {
            Story story = range.Story;
            CharFormat format = story.Chars[at].F.Clone();
            Replacement.Overrides.ForEach(o => o(format));
            story.Chars.RemoveRange(at, length);
            return story.Insert(at, Unescape(Replacement.Text), format);
        }

        /// <summary>
        /// Only FindText and Replace are read here. MatchCase, MatchWholeWord, MatchWildcards,
        /// Forward, Wrap, ReplaceWith and the rest are ignored, so matching is always
        /// case-sensitive and forward, and the new text comes only from Replacement.Text. Word
        /// honours these arguments.
        /// </summary>
        public bool Execute(object FindText = null, object MatchCase = null, object MatchWholeWord = null, object MatchWildcards = null,
            object MatchSoundsLike = null, object MatchAllWordForms = null, object Forward = null, object Wrap = null,
            object Format = null, object ReplaceWith = null, object Replace = null, object MatchKashida = null,
            object MatchDiacritics = null, object MatchAlefHamza = null, object MatchControl = null)
        {
            string pattern = Unescape(FindText is string ? (string)FindText : Text);
            if (pattern.Length == 0)
                return false;
            WdReplace replace = Replace is WdReplace ? (WdReplace)Replace : WdReplace.wdReplaceNone;
            bool wrap = this.Wrap == WdFindWrap.wdFindContinue;
            if (replace == WdReplace.wdReplaceAll)
            {
                int at = wrap ? 0 : range.Start, found = 0;
                while ((at = Next(pattern, at)) >= 0 && (wrap || at + pattern.Length <= range.End))
                {
                    at += ReplaceAt(at, pattern.Length);
                    found++;
                }
                return found > 0;
            }
            int match = Next(pattern, range.Start);
            if (match < 0 && wrap)
                match = Next(pattern, 0);
            if (match < 0)
                return false;
            int length = replace == WdReplace.wdReplaceOne ? ReplaceAt(match, pattern.Length) : pattern.Length;
            range.Start = match;
            range.End = match + length;
            return true;
        }
    }

    public class Replacement
    {
        internal readonly List<Action<CharFormat>> Overrides = new List<Action<CharFormat>>();

        public Replacement()
        {
            Font = new Font(() =>
            {
                CharFormat f = new CharFormat();
                Overrides.ForEach(o => o(f));
                return f;
            }, Overrides.Add);
        }

        public string Text { get; set; }
        public Font Font { get; private set; }

        public void ClearFormatting()
        {
            Overrides.Clear();
        }
    }
}
