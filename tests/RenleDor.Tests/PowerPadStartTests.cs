using System.IO;
using System.Linq;
using Microsoft.Win32;
using Xunit;

namespace RenleDor.Tests
{
    /// <summary>PowerPad's start in the Word stand-in, and the service it hosts.</summary>
    [Collection("PowerPad")]
    public class PowerPadStartTests
    {
        readonly PowerPadFixture powerPad;

        public PowerPadStartTests(PowerPadFixture powerPad)
        {
            this.powerPad = powerPad;
        }

        dynamic Property(string name)
        {
            return ((Microsoft.Office.Interop.Word.DocumentProperties)powerPad.Word.ActiveDocument.CustomDocumentProperties)[name].Value;
        }

        [Fact]
        public void StartupFillsTheTitleBlockAndGivesAFreshGuid()
        {
            Assert.Equal("Acme Structures", Property("T1"));
            Assert.Equal("Newtown NT1 1AA", Property("T4"));
            Assert.Equal("Tel : 01234 567890", Property("T5"));
            Assert.Equal("Fax : 01234 567891", Property("T6"));
            string guid = Property("PowerPadGUID");
            Assert.Matches("^[0-9A-F]{8}$", guid);
            Assert.Equal(guid, Registry.CurrentUser.OpenSubKey(@"Software\RenleDor\Settings08").GetValue("PowerPadDocGUID"));
            Assert.Contains("«field=DOCPROPERTY T1|Acme Structures»", powerPad.Saved());

            // The stock first line brings the placeholder lines instead.
            Registry.CurrentUser.CreateSubKey(@"Software\RenleDor\Settings08").SetValue("T1", "RenleDor PowerPad");
            string[] titleBlock = new LordaTia.Registry().getAndUpdateFields();
            Assert.Equal("RenleDor User Company", titleBlock[0]);
            Assert.Equal("application directory.", titleBlock[3]);
            Assert.Equal("", titleBlock[4]);
            Assert.Equal("RenleDor User Company", Property("T1"));
        }

        [Fact]
        public void CheckVstoAnswersAndSetCalcPrintsTheWizardFile()
        {
            Assert.True(powerPad.Client.CheckVSTO());
            PowerPadFixture.Export("WExport.txt", "Calculation wizard", "v1",
                "Sub-Heading", "Loads", "", "", "", "", "",
                "=Dead load", "g_k", "1000", "= 2.5", "kN/m2", "", "",
                "Sub-Heading (Reset)", "Checks", "", "", "", "", "",
                "Moment", "=M_Ed = 10", "######", "-12.0", "kNm", "", "");
            powerPad.Client.SetCalc();
            string saved = powerPad.Saved();
            Assert.Contains("«style=PPHeading2»Loads\n«table widths=141.732;212.598;70.866;68.031 borders=»\n"
                + "| Dead load | g«sub»k | «align=right» 2.5  | «align=right»kN/m² |\n«/table»\n"
                + "«style=PPHeading1»Checks\n«table widths=141.732;212.598;70.866;68.031 borders=»\n"
                + "| Moment | M«sub»Ed«» = 10 | «align=right»12.0  | «align=right»kNm |\n«/table»", saved);
            Assert.True(powerPad.Word.Visible);
        }

        [Fact]
        public void AMissingExportOrABrokenLineIsLoggedAndWordShown()
        {
            PowerPadFixture.ClearErrorLog();
            File.Delete(Path.Combine(PowerPadFixture.DataFolder, "WExport.txt"));
            powerPad.Client.SetCalc();
            Assert.Contains("CalculationWizard_main(): ", PowerPadFixture.ErrorLog());
            Assert.True(powerPad.Word.Visible);

            // A record cut short by the end of the file breaks the print.
            PowerPadFixture.ClearErrorLog();
            PowerPadFixture.Export("WExport.txt", "Calculation wizard", "v1", "=Dead load", "g_k");
            powerPad.Client.SetCalc();
            Assert.Contains("CalculationWizard_main(): ", PowerPadFixture.ErrorLog());
            Assert.True(powerPad.Word.Visible);
        }
    }
}
