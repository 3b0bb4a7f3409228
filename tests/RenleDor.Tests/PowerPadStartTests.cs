/*
 * Starts PowerPad through PowerPadProcess, drives its WCF service and checks what it saves and
 * logs. Title block values are written to the user's Settings08 registry key before each start so
 * the host's process reads them. The class joins the "PowerPad" collection because its tests share
 * WExport.txt and the error log in the data folder. Each test calls Stop before the process is
 * disposed, because Stop is what saves the document and returns its text.
 */
using System.IO;
using Microsoft.Win32;
using Xunit;

namespace RenleDor.Tests
{
    /// <summary>PowerPad's start from the host example, and the service it hosts.</summary>
    [Collection("PowerPad")]
    public class PowerPadStartTests
    {
        /// <summary>
        /// Sets only T1 through Tn for n lines, so higher-numbered values from an earlier call stay
        /// in the key. A call with one line leaves T2 and up as they were.
        /// </summary>
        static void TitleBlock(params string[] lines)
        {
            // Closing the key writes it out for the host's process.
            using (RegistryKey settings = Registry.CurrentUser.CreateSubKey(@"Software\RenleDor\Settings08"))
                for (int i = 0; i < lines.Length; i++)
                    settings.SetValue("T" + (i + 1), lines[i]);
        }

        /// <summary>
        /// Declares six empty properties and a header field on T1 with an empty result after the
        /// bar, so the test can see both the properties and the field filled.
        /// </summary>
        const string TitleBlockDocument = "PowerPad document\nproperty T1: \nproperty T2: \nproperty T3: \nproperty T4: \nproperty T5: \nproperty T6: \n"
            + "header:\n«field=DOCPROPERTY T1|»\nbody:\n\n";

        [Fact]
        public void StartupFillsTheTitleBlockAndGivesAFreshGuid()
        {
            // Five values give six properties: the expected text puts the fifth value's two
            // entries, which are separated by a run of spaces, into T5 and T6.
            TitleBlock("Acme Structures", "Civil and Structural", "2 High Street", "Newtown NT1 1AA", "Tel : 01234 567890          Fax : 01234 567891");
            string saved;
            using (var powerPad = new PowerPadProcess(TitleBlockDocument))
                saved = powerPad.Stop();
            Assert.Contains("property T1: Acme Structures\nproperty T2: Civil and Structural\nproperty T3: 2 High Street\n"
                + "property T4: Newtown NT1 1AA\nproperty T5: Tel : 01234 567890\nproperty T6: Fax : 01234 567891\n", saved);
            Assert.Contains("«field=DOCPROPERTY T1|Acme Structures»", saved);
            // Read after the host has exited. The value must be eight uppercase hex digits and
            // must match the PowerPadGUID property saved in the document.
            string guid = (string)Registry.CurrentUser.OpenSubKey(@"Software\RenleDor\Settings08").GetValue("PowerPadDocGUID");
            Assert.Matches("^[0-9A-F]{8}$", guid);
            Assert.Contains("property PowerPadGUID: " + guid + "\n", saved);

            // The stock first line brings the placeholder lines instead.
            TitleBlock("RenleDor PowerPad");
            // Only T1 changes here, yet the expected T2 to T6 are the placeholder lines, so the
            // host replaces the whole block. The GUID check only requires that the earlier GUID is
            // gone.
            using (var powerPad = new PowerPadProcess(TitleBlockDocument))
                saved = powerPad.Stop();
            Assert.Contains("property T1: RenleDor User Company\nproperty T2: To place your details here, please copy your custom\n"
                + "property T3: user title block file to the RenleDor\nproperty T4: application directory.\nproperty T5: \nproperty T6: \n", saved);
            Assert.DoesNotContain("property PowerPadGUID: " + guid + "\n", saved);
        }

        [Fact]
        public void CheckVstoAnswersAndSetCalcPrintsTheWizardFile()
        {
            // Two header lines, then records of seven lines each. The expected body shows
            // "Sub-Heading" as PPHeading2 and "Sub-Heading (Reset)" as PPHeading1, a leading "="
            // dropped, "_" opening a subscript, "m2" shown as "m²", and the third line of a record
            // not printed.
            PowerPadProcess.Export("WExport.txt", "Calculation wizard", "v1",
                "Sub-Heading", "Loads", "", "", "", "", "",
                "=Dead load", "g_k", "1000", "= 2.5", "kN/m2", "", "",
                "Sub-Heading (Reset)", "Checks", "", "", "", "", "",
                "Moment", "=M_Ed = 10", "######", "-12.0", "kNm", "", "");
            using (var powerPad = new PowerPadProcess())
            {
                Assert.True(powerPad.Client.CheckVSTO());
                powerPad.Client.SetCalc();
                Assert.Equal("«style=PPHeading2»Loads\n«table widths=141.732;212.598;70.866;68.031 borders=»\n"
                    + "| Dead load | g«sub»k | «align=right» 2.5  | «align=right»kN/m² |\n«/table»\n"
                    + "«style=PPHeading1»Checks\n«table widths=141.732;212.598;70.866;68.031 borders=»\n"
                    + "| Moment | M«sub»Ed«» = 10 | «align=right»12.0  | «align=right»kNm |\n«/table»\n", PowerPadProcess.Body(powerPad.Stop()));
            }
        }

        [Fact]
        public void AMissingExportOrABrokenLineIsLoggedAndWordShown()
        {
            using (var powerPad = new PowerPadProcess())
            {
                // Cleared after the host is up, so only entries from the SetCalc call below are
                // counted.
                PowerPadProcess.ClearErrorLog();
                File.Delete(Path.Combine(PowerPadProcess.DataFolder, "WExport.txt"));
                powerPad.Client.SetCalc();
                Assert.Contains("CalculationWizard_main(): ", PowerPadProcess.ErrorLog());

                // A record cut short by the end of the file breaks the print.
                PowerPadProcess.ClearErrorLog();
                // The header is followed by only two lines of a seven-line record.
                PowerPadProcess.Export("WExport.txt", "Calculation wizard", "v1", "=Dead load", "g_k");
                powerPad.Client.SetCalc();
                Assert.Contains("CalculationWizard_main(): ", PowerPadProcess.ErrorLog());
                powerPad.Stop();
                // Output holds the rest of the host's standard output only after Stop has read it
                // to the end.
                Assert.EndsWith("; Word visible\n", powerPad.Output);
            }
        }
    }
}
