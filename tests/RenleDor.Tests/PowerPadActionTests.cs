/*
 * Drives the WordActions service call of a running PowerPad process. Each test stages the lines of
 * WordActions.txt, or WExport.txt, with PowerPadProcess.Export, starts a process on a document
 * given as text, invokes the action through its client and checks the document saved on Stop. The
 * first staged line picks the action by number, and the following lines feed it in order. ActOn
 * and Act wrap that sequence and keep the process output for tests that check Word was shown;
 * tests that need the desktop use xclip and xdotool.
 */
using System.IO;
using Microsoft.Win32;
using Xunit;

namespace RenleDor.Tests
{
    /// <summary>WordActions: the RenleDor program's Word actions, run through the service.</summary>
    [Collection("PowerPad")]
    public class PowerPadActionTests
    {
        /// <summary>
        /// Output of the last process run by ActOn, kept after the process is disposed so a test
        /// can check its last line.
        /// </summary>
        string output;

        /// <summary>Runs WordActions.txt on the document and gives back what it holds then, as saved.</summary>
        string ActOn(string document, params string[] wordActions)
        {
            PowerPadProcess.Export("WordActions.txt", wordActions);
            using (var powerPad = new PowerPadProcess(document))
            {
                powerPad.Client.WordActions();
                // Stop returns the saved document and must come before Output is read. Body keeps
                // only the body part, which is all the assertions compare.
                string body = PowerPadProcess.Body(powerPad.Stop());
                output = powerPad.Output;
                return body;
            }
        }

        string Act(params string[] wordActions)
        {
            // A minimal document in the saved format, with empty header and body sections, so any
            // body text afterwards is what the action added.
            return ActOn("PowerPad document\nheader:\nbody:\n\n", wordActions);
        }

        static string Picture(string name)
        {
            // Creates a real file in DataFolder so the actions find it. The assertions compare
            // only the picture path, not the file's content.
            string path = Path.Combine(PowerPadProcess.DataFolder, name);
            File.WriteAllText(path, "picture");
            return path;
        }

        [Fact]
        public void InformationAndFileLocationArePrinted()
        {
            Assert.Equal("«style=PPCourier»Job 42\n«style=PPCourier»Beam B1\n", Act("1", "Job 42", "Beam B1"));
            // Action 5 prints an empty PPFileRef line and then the file location when its last
            // line is 0, and prints nothing when it is 1.
            Assert.Equal("«style=PPFileRef»\n«style=PPFileRef»📂 C:\\Jobs\\42.msd\n", Act("5", "C:\\Jobs\\42.msd", "0"));
            Assert.Equal("", Act("5", "C:\\Jobs\\42.msd", "1"));
        }

        [Fact]
        public void TitleAndPunchListPicturesAreInserted()
        {
            Picture("BMPFILE.BMP");
            string punch = Picture("punch.bmp");
            // The title photo's path is built with a Windows separator, which Mono's IO map resolves.
            Assert.Equal("«picture=" + PowerPadProcess.DataFolder + "\\BMPFILE.BMP»\n", Act("3", ""));
            Assert.Equal("«picture=" + punch + "»\n", Act("4", "", punch));
            // A punch list picture whose file does not exist adds nothing to the document.
            Assert.Equal("", Act("4", "", Path.Combine(PowerPadProcess.DataFolder, "missing.bmp")));
        }

        [Fact]
        public void StickerAndMasterKeyTablesAreBuilt()
        {
            string sticker = Act("7", "Sticker", "60", "Mark", "B1", "90", "Size|(mm)", "203x133");
            Assert.Contains("«table widths=60;90 borders=Top,Left,Right,Bottom,Vertical,Horizontal»", sticker);
            // Replace turns the shaded, centred, bold prefix of each header cell into an asterisk
            // so the expected table stays readable. The widths 60 and 90 are the two column widths
            // given in the staged lines.
            Assert.Contains("| «span=2»*Sticker |\n| *Mark | *Size¶(mm) |\n| B1 | 203x133 |", sticker.Replace("«shade=Gray05»«valign=center»«align=center»«b»", "*"));

            string key = Act("11", "Master key", "A|1|2|3|B|B|4|5|6|I|C|7");
            // The last row, C and 7, is padded to the four columns with empty cells.
            Assert.Contains("| «span=4»*Master key |\n| «b»A | «b»1 | «b»2 | «b»3 |\n| «i»B | «i»4 | «i»5 | «i»6 |\n| C | 7 |  |  |",
                key.Replace("«shade=Gray05»«valign=center»«align=center»«b»", "*"));
        }

        [Fact]
        public void PasteGoesInAtTheCursorAndABackspaceCanFollow()
        {
            // Something copied to the desktop's clipboard, which xclip keeps offering.
            var copy = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("xclip", "-selection clipboard")
            {
                UseShellExecute = false,
                RedirectStandardInput = true,
            });
            copy.StandardInput.Write("pasted");
            copy.StandardInput.Close();
            copy.WaitForExit();
            const string document = "PowerPad document\nheader:\nbody:\nExisting text\n";
            Assert.Equal("Existing textpasted\n", ActOn(document, "8", "1", "0", "0"));
            // Both runs start from the same existing text. The first pastes after it; the second
            // also sends a backspace, which removes the final d of pasted.
            Assert.Equal("Existing textpaste\n", ActOn(document, "8", "0", "1", "1"));
        }

        [Fact]
        public void SettingsChangeTheLogo()
        {
            string logo = Picture("logo.bmp");
            // The logo path is stored under the current user's Settings08 key before the run.
            // Settings action 9 with choice 3 then replaces the header's picture with that file
            // and keeps the text after it.
            using (RegistryKey settings = Registry.CurrentUser.CreateSubKey(@"Software\RenleDor\Settings08"))
                settings.SetValue("Logo", logo);
            PowerPadProcess.Export("WordActions.txt", "9", "", "3");
            using (var powerPad = new PowerPadProcess("PowerPad document\nheader:\n«picture=" + Picture("old.bmp") + "»Acme\nbody:\n\n"))
            {
                powerPad.Client.WordActions();
                Assert.Contains("header:\n«picture=" + logo + "»Acme\nbody:", powerPad.Stop());
            }
        }

        static void Desktop(string arguments)
        {
            // Runs the arguments as one bash -c command, so the $() and arithmetic in the xdotool
            // script are expanded, and waits for it to finish. The arguments must not contain a
            // double quote, which would end the quoted command.
            using (var xdotool = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("bash", "-c \"" + arguments + "\"") { UseShellExecute = false }))
                xdotool.WaitForExit();
        }

        [Fact]
        public void SettingsOpenTheCoverPage()
        {
            PowerPadProcess.Export("WordActions.txt", "9", "", "4");
            using (var powerPad = new PowerPadProcess("PowerPad document\nproperty T1: \nheader:\nbody:\n\n"))
            {
                // WordActions blocks while the Cover Page dialog is open, so it runs as a task
                // while the desktop script fills in the dialog. Waiting at most 30 seconds turns a
                // dialog that never closes into a failed assertion instead of a hung test.
                var call = System.Threading.Tasks.Task.Run(() => powerPad.Client.WordActions());
                // As a user: click into the first line of the title block, retype it, press Enter.
                Desktop("W=$(xdotool search --sync --name 'Cover Page' | head -1); eval $(xdotool getwindowgeometry --shell $W); "
                    + "xdotool mousemove $((X+100)) $((Y+20)) click 1; sleep 0.5; xdotool key End $(printf 'BackSpace %.0s' $(seq 40)); "
                    + "xdotool type 'Bridge Co'; xdotool key Return");
                Assert.True(call.Wait(30000));
                // The title block is stored, then read back into the document's properties.
                Assert.Contains("property T1: Bridge Co\n", powerPad.Stop());
            }
        }

        [Fact]
        public void SaveClosesAndReopensTheDocument()
        {
            PowerPadProcess.Export("WordActions.txt", "10");
            using (var powerPad = new PowerPadProcess("PowerPad document\nheader:\nbody:\nKept text\n"))
            {
                // Emptying the file first means the assertion can only pass if action 10 wrote the
                // document back to disk.
                File.WriteAllText(powerPad.file, "");
                powerPad.Client.WordActions();
                Assert.Contains("body:\nKept text\n", File.ReadAllText(powerPad.file));
                powerPad.Stop();
            }
            // A document never saved stays as it is when its Save As dialog is cancelled.
            using (var powerPad = new PowerPadProcess(null))
            {
                powerPad.Client.WordActions();
                // No Document1 file appears in the working folder, which shows that the cancelled
                // save wrote nothing.
                Assert.False(File.Exists(Path.Combine(powerPad.WorkingFolder, "Document1")));
                powerPad.Stop();
            }
        }

        [Fact]
        public void TheCalculationWizardFollowsTitleHiddenTextAndCover()
        {
            // The staged WExport.txt holds the wizard's rows. Action 13 prints the title, the
            // hidden wizard data and the cover picture first, then the table built from those
            // rows.
            PowerPadProcess.Export("WExport.txt", "Calculation wizard", "v1", "=Dead load", "g_k", "", "= 2.5", "kN/m2", "", "");
            string cover = Picture("cover.bmp");
            string printed = Act("13", "", "Beam check", "wizard data", cover);
            Assert.StartsWith("«style=PPTitle»Beam check«hidden size=1»wizard data«»\n«style=PPTitle»«picture=" + cover + "»\n«table ", printed);
            // An underscored name prints with a subscript, so g_k becomes g«sub»k, and the unit m2
            // becomes m².
            Assert.Contains("| Dead load | g«sub»k | «align=right» 2.5  | «align=right»kN/m² |", printed);
            // A missing cover picture leaves two empty paragraphs.
            Assert.StartsWith("«style=PPTitle»Beam check«hidden size=1»wizard data«»\n«style=PPTitle»\n«style=PPTitle»\n«table ",
                Act("12", "", "Beam check", "wizard data", Path.Combine(PowerPadProcess.DataFolder, "none.bmp")));
        }

        [Fact]
        public void ColumnsPrintThisFileAndTheOtherExport()
        {
            PowerPadProcess.Export("WExport.txt", "RenleDor export", "BOther export");
            // The "Z" line ends the paragraph, then prints the other export.
            Assert.Equal("«style=PPTitle1»Columns\n\n«style=PPTitle1»Other export\n", Act("14", "BColumns", "Z"));
        }

        [Fact]
        public void OtherKeysAndShortFilesOnlyShowWord()
        {
            // Actions 6 and 2 print nothing here, yet the process output still ends with the note
            // that Word was made visible.
            Assert.Equal("", Act("6"));
            Assert.EndsWith("; Word visible\n", output);
            Assert.Equal("", Act("2"));
            Assert.EndsWith("; Word visible\n", output);

            // The error log is cleared so the next check sees only this run. Action 5 given one
            // line fewer than it reads logs an error from WordAction_main and still shows Word.
            PowerPadProcess.ClearErrorLog();
            Assert.Equal("", Act("5", "C:\\Jobs\\42.msd"));
            Assert.Contains("WordAction_main(): ", PowerPadProcess.ErrorLog());
            Assert.EndsWith("; Word visible\n", output);
        }
    }
}
