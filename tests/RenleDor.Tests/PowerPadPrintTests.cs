/*
 * Tests the VScrollPrint service call, which prints the lines of a staged WExport.txt into a new
 * PowerPad document. Print stages the lines, starts the process, calls the service, stops it and
 * returns the saved body, keeping the process output for the checks that Word was shown. After a
 * first line naming the export, the first character of each line selects how the line prints:
 * titles, calculation columns, pictures, or Q-prefixed result tables. Expected strings are
 * compared after the shaded header cell prefix is reduced to an asterisk.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Xunit;

namespace RenleDor.Tests
{
    /// <summary>VScrollPrint: the RenleDor export printed into the document through the service.</summary>
    [Collection("PowerPad")]
    public class PowerPadPrintTests
    {
        /// <summary>
        /// Output of the last process run by Print, read by ABadTableHeaderIsLoggedAndWordShown.
        /// </summary>
        string output;

        /// <summary>Prints the export into a new document and gives back what was printed, as saved.</summary>
        string Print(params string[] export)
        {
            PowerPadProcess.Export("WExport.txt", export);
            // With no document argument the print goes into a new document, so the body holds only
            // what was printed.
            using (var powerPad = new PowerPadProcess())
            {
                powerPad.Client.VScrollPrint();
                // Stop comes first because Output is read after the process has ended; disposal
                // follows the return.
                string saved = powerPad.Stop();
                output = powerPad.Output;
                return PowerPadProcess.Body(saved);
            }
        }

        [Fact]
        public void EveryLineKindPrints()
        {
            // The W line names this file, which must exist for the picture to be inserted by its
            // path.
            string picture = Path.Combine(PowerPadProcess.DataFolder, "plan.bmp");
            File.WriteAllText(picture, "picture");
            // A lines print upper-cased in PPTitle and B lines in PPTitle1. Digit lines fill the
            // columns of a calculation table, and tab-separated T lines make a bordered table. W
            // inserts a picture, and a QH header followed by QP rows and QE builds a result table.
            string printed = Print("RenleDor export",
                "AWind loading to BS 6399 - part 2", "BSite data", "1Basic wind speed", "2V_b", "8= 22.0", "Dsup", "FSigma",
                "ABeam design", "CHeading ~Deg", "1Load", "2w", "3= 5 kN/m2", "EBold line", "HHeading H", "IHeading I", "JHeading J",
                "KMatrix 1 2", "L4200 secured", "MCourier text", "NWingding", "Ssubscript", "X6900x_1^2", "next", "skipped",
                "TCol A\tCol B", "T1\t2", "W" + picture, "GSigma", "I~a ~Alpha ~ALPHA ~XI ~CHI m2 ®",
                "QH1|-1|-1|0|6|Reactions|0|0|0|0|1|2|3|4|5|6|7|8|9|10|11|12", "QP1", "QPa", "QPb", "QPc", "QPd", "QPe", "QE", "");
            foreach (string expected in new[]
            {
                "«style=PPTitle»WIND LOADING TO BS 6399 - PART 2\n«style=PPTitle1»Site data\n«table widths=148.818;342.992 borders=»\n| Basic wind speed | V«sub»b«»= 22.0«sup»sup«» σ |",
                "«style=PPTitle»BEAM DESIGN\n«style=PPHeading1»Heading °\n«table widths=141.732;212.598;70.866;68.031 borders=»\n| Load | w | «align=right»= 5 kN/m² |  |",
                "«style=PPNormalCentred»«b»Bold line\n«style=PPHeading2»«»Heading H\n«style=PPHeading2»Heading I\n«style=PPHeading2»Heading J\n",
                "«style=PPCourier»  Matrix 1 2\n\t secured\n«style=PPCourier»Courier text\n«font=Wingdings»Wingding\n«sub»subscript\n",
                "«»x«sub»1«sup»2«» x«sub»1«sup»2«» x«sub»1«sup»2«» \n",
                "borders=Top,Left,Right,Bottom,Vertical,Horizontal»\n| Col A | Col B |\n| 1 | 2 |\n«/table»\n «picture=" + picture + "»",
                "«style=PPHeading2»α α Α Ξ Χ m² \n",
                "*Reactions |\n| *Node | «span=3»*Directional Reactions (kN) | «span=3»*Moment Reactions (kNm) |",
            })
                Assert.Contains(expected, printed.Replace("«shade=Gray05»«valign=center»«align=center»«b»", "*"));
            // The skipped line is read but never printed.
            Assert.DoesNotContain("skipped", printed);

            // Each pair of hashes makes its own text bold.
            Assert.Contains("| Span «b»one«» of «b»two | L |", Print("RenleDor export", "ABeam", "1Span #one# of #two#", "2L", "3= 5 m", ""));
            // A QS line or a Total line starts a row before the last one is full.
            Assert.Contains("| 1 | a |  |  |  |  |  |\n| 2 | b |  |  |  |  |  |\n| Total | 9 | x | x | x | x | x |\n| 3 |",
                Print("RenleDor export", "QH1|-1|-1|0|6|Reactions|0|0|0|0|1|2|3|4|5|6|7|8|9|10|11|12", "QP1", "QPa", "QS", "QP2", "QPb", "QPTotal", "QP9", "QPx", "QPx", "QPx", "QPx", "QPx", "QP3", "QE", ""));
            // The fixed-project marker keeps the registered sign.
            Assert.Contains("Fixed ® kept", Print("RenleDor export", "IO Released   ® Fixed", "IFixed ® kept", ""));
        }

        [Fact]
        public void EachTableTypeBuildsItsHeaderRows()
        {
            var export = new List<string> { "RenleDor export" };
            // frame type, per case, beam, grid references, table type, title, data columns
            var tables = new[]
            {
                "1|-1|-1|0|1|T1|10", "1|-1|-1|0|2|T2|8", "1|-1|1|1|2|T2 beam|7", "1|-1|-1|0|3|T3|8", "1|-1|-1|0|4|T4|9",
                "1|1|-1|1|5|T5|11", "1|-1|-1|0|6|T6|7", "2|-1|-1|0|7|T7 frame 2|8", "1|-1|-1|0|7|T7|8", "1|-1|-1|0|8|T8 per node|14",
                "1|1|-1|0|8|T8|10", "4|-1|-1|0|9|T9 frame 4|6", "1|-1|-1|0|9|T9|8", "1|-1|-1|0|22|T22 per node|8",
                "1|1|-1|0|22|T22|7", "1|-1|-1|0|25|T25|11",
            };
            foreach (string table in tables)
            {
                string[] f = table.Split('|');
                // Each entry keeps its first six fields and gets a fixed tail of numbers; its
                // seventh field is the count of QP rows. For example, 1|-1|-1|0|1|T1|10 gives
                // QH1|-1|-1|0|1|T1|3|4|5|6|1|2|…|12, then QP1 to QP10, then QE.
                export.Add("QH" + string.Join("|", f.Take(6)) + "|3|4|5|6|1|2|3|4|5|6|7|8|9|10|11|12");
                export.AddRange(Enumerable.Range(1, int.Parse(f[6])).Select(i => "QP" + i));
                export.Add("QE");
            }
            // All sixteen tables print into one document, so every expected header must be found
            // in the same text.
            string printed = Print(export.ToArray()).Replace("«shade=Gray05»«valign=center»«align=center»«b»", "*");
            // The frame type, per-case and beam fields change the headings. Frame types 2 and 4
            // change T7 and T9, while the beam and per-case flags change T2, T8 and T22.
            foreach (string expected in new[]
            {
                "| «span=10»*T1 |\n| *Node | «span=4»*Nodal Def. (mm and degrees) | *Node | «span=4»*Nodal Def. (mm and degrees) |\n| «merged» | *δX → | *δY ↑ | *θZ ↗ | *δXY | «merged» |",
                "| «span=8»*T2 |\n| *Span No. | *Axial Force (kN) | «span=2»*Shear Force (kN) | «span=2»*Bending Moment (kNm) | *Maximum Moment (kNm) | *Maximum Deflection (mm@m) |\n| «merged» | «merged» | *End 1 | *End 2 | *End 1 | *End 2 | «merged» | «merged» |",
                "| «span=7»*T2 beam |\n| *Load Case No. | *Node End1 End2 | *Torque Moment (kNm) |",
                "| «span=8»*T3 |\n| *Node | «span=3»*Node5 | *Node | «span=3»*Node6 |\n| «merged» | *Rx → (kN) | *Ry ↑ (kN) | *Mz ↗ (kNm) | «merged» |",
                "| «span=9»*T4 |\n| *Node | «span=4»*Nodal Displacements (mm) | «span=4»*Nodal Rotation (degrees) |",
                "| «span=11»*T5 |\n| *Load Case | *Node End1 End2 | *Axial Force (kN) | *Torque Moment (kNm) | «span=2»*Shear Force (kN) |",
                "| «span=7»*T6 |\n| *Node | «span=3»*Directional Reactions (kN) | «span=3»*Moment Reactions (kNm) |",
                "| «span=8»*T7 frame 2 |\n| *Node | «span=3»*Node3 Displacements | *Node | «span=3»*Node4 Displacements |",
                "| «span=8»*T7 |\n| *Node | «span=3»*Node 3 Displacements (mm) | *Node | «span=3»*Node 4 Displacements (mm) |",
                "| «span=14»*T8 per node |\n| *Member | «span=2»*Nodes ¶End 1-2 | *Force (kN) |",
                "| «span=3»*Member Forces (Member 1) | «span=3»*Member Forces (Member 5) | «span=3»*Member Forces (Member 9) |\n| «merged» | *Nodes ¶2-3 | «span=2»*L = 4.000 m |",
                "| «span=6»*T9 frame 4 |\n| *Node | «span=2»*Node 5 | *Node | «span=2»*Node 6 |\n| «merged» | *Rx → (kN) | *Ry ↑ (kN) | «merged» | *Rx → (kN) | *Ry ↑ (kN) |",
                "| «span=8»T9 |\n| Node | «span=3»Node 5 | Node | «span=3»Node 6 |\n| «merged» | Rx → (kN) | Ry ↑ (kN) | Rz ↗ (kN) | «merged» | Rx → (kN) |",
                "| «span=8»*T22 per node |\n| *Span No. | *Axial Force (kN) | «span=2»*Shear Force (kN) | «span=2»*Bending Moment (kNm) |",
                "| «span=7»*T22 |\n| *Member No. | *Node¶End 1¶End 2 | *Axial Force (kN) |",
                "| «span=11»*T25 |\n| *Member No. | *Node¶End 1¶End 2 | *Axial Force (kN) | *Torque Moment (kNm) |",
            })
                Assert.Contains(expected, printed);
        }

        [Fact]
        public void CalculationTextFollowsItsDepths()
        {
            string printed = Print("RenleDor export", "ANot wind", "1Depth one", "2Depth two", "3Depth three", "4Depth four",
                "5continued", "8 appended", "1a", "9 =1", "5more",
                "AWind loading to BS 6399 - part 2", "1a", "9 =1", "5more", "B");
            Assert.Contains("| Depth one | Depth two | «align=right»Depth three | «align=right»Depth four |\n"
                + "|   continuedappende =1 |  |  |  |\n|   more |  |  |  |", printed);
            // Wind loading drops the tab before each line end, and prints in two columns.
            Assert.Contains("«table widths=148.818;342.992 borders=»\n| a =1 |  |\n|   more |  |", printed);
        }

        [Fact]
        public void ABadTableHeaderIsLoggedAndWordShown()
        {
            // Two bad headers: one with only three fields, and one whose table type is x instead
            // of a number.
            foreach (string header in new[] { "QH1|-1|-1", "QH1|-1|-1|0|x|T|0|0|0|0|1|2|3|4|5|6|7|8|9|10|11|12" })
            {
                // The log is cleared for each header, so each check sees only its own run's
                // entries.
                PowerPadProcess.ClearErrorLog();
                Print("RenleDor export", "BBefore", header, "QP1", "QE", "");
                Assert.Contains("VScrollPrint_main(): ", PowerPadProcess.ErrorLog());
                // The output still ends with the Word visible note, even though printing failed.
                Assert.EndsWith("; Word visible\n", output);
            }
        }
    }
}
