/*
 * Tests of the Revit.MS exchange-file layer. Command objects are filled, handed to a RevitToMS
 * exporter and written as text blocks scaled by its factor. The Data*List readers parse
 * original.MSR and revised.RMS from the data folder beside the test assembly; the arrays are
 * passed by ref. The diff methods then compare the revised lists with the originals held by the
 * same list object, so each list must have read both files first.
 */
using System;
using System.Collections;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using Microsoft.Win32;
using Revit.MS;
using Xunit;

namespace RenleDor.Tests
{
    /// <summary>The exchange-file layer: writing command blocks, reading them back and diffing revisions.</summary>
    public class RevitMSTests
    {
        static string[] Data(string name)
        {
            return File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "RevitMS", name));
        }

        [Fact]
        public void WritesTheVersionThenEachBlockScaled()
        {
            // With a factor of 0.5, every length is halved on write. Story height 4 becomes 2,
            // grid 10 and 2 become 5 and 1, and beam coordinates {0,0,4,10,0,4} become
            // 0,0,2,5,0,2.
            var exporter = new RevitToMS(0.5);
            var stories = new MSCmdStory("STORY", "stories", "; s");
            Assert.True(stories.addStory("Ground", 0, true, 1));
            Assert.True(stories.addStory("First", 4, false, 2));
            // An elevation of 4.0005 sits within tolerance of the existing 4, so the story is
            // refused.
            Assert.False(stories.addStory("Again", 4.0005, true, 3));
            var grid = new MSCmdGridLine("GRIDLINE", "grid", "; g");
            grid.addGridLine("A", 0, 10, 2, 2);
            var elements = new MSCmdElement("ELEMENT", "elements", "; e");
            Assert.Equal(1, elements.addElement(ElementType.BEAM, 1, 3, 1, 2, 0, new double[] { 0, 0, 4, 10, 0, 4 }));
            // The same coordinates under other node numbers are refused with -1.
            Assert.Equal(-1, elements.addElement(ElementType.BEAM, 1, 3, 5, 6, 0, new double[] { 0, 0, 4, 10, 0, 4 }));
            // Numbering continues from the last accepted element, so the wall gets 2.
            Assert.Equal(2, elements.addElement(ElementType.WALL, 2, 4, 2, 1, new double[] { 0, 0, 0, 10, 0, 0, 10, 0, 4 }));
            Assert.Equal(1, elements.getElementNumber(ElementType.BEAM, 2, 1, 0, new double[] { 0, 0, 4, 10, 0, 4 }));
            // The beam is still found with its ends swapped, but the brace below is not found on
            // the same coordinates, so type is part of the match.
            Assert.Equal(1, elements.getElementNumber(ElementType.BEAM, 2, 1, 0, new double[] { 10, 0, 4, 0, 0, 4 }));
            Assert.Equal(-1, elements.getElementNumber(ElementType.BRACE, 1, 2, 0, new double[] { 0, 0, 4, 10, 0, 4 }));
            var releases = new MSCmdFrameRls("FRAME-RLS", "releases", "; r");
            releases.addFrameRls(1, true, "000011", 0, 0, 0, 0, 0, 0, "000001", 0, 0, 0, 0, 0, 0, "");
            var links = new MSCmdRigidLink("RIGIDLINK", "links", "; l");
            links.addRigidLink(7, 8);
            links.addRigidLink(8, 7);
            // The expected output merges these into one row for 7 that lists 8 and 9.
            links.addRigidLink(7, 9);
            foreach (MSCmdBase cmd in new MSCmdBase[] { stories, grid, elements, releases, links })
                exporter.addCmd(cmd);
            string file = Path.GetTempFileName();
            exporter.writeFile(file);

            // The exporter ends lines with CRLF; splitting on that alone keeps the blank and
            // single-space lines intact.
            string[] lines = File.ReadAllText(file).Split(new[] { "\r\n" }, StringSplitOptions.None);
            File.Delete(file);
            Assert.Equal(new[] { "*VERSION", "15.02.01" }, lines.Take(2));
            // Skip(3) passes the version pair and the line after it. A story row writes its flag
            // as YES or NO, and the block ends with a single-space line.
            Assert.Equal(new[] { "*STORY  ; stories", "; s", "   Ground,  0,  YES,  1, 0, 0, 0, 0, 0", "   First,  2,  NO,  2, 0, 0, 0, 0, 0", " " }, lines.Skip(3).Take(5));
            Assert.Contains("   A,  0,  5,  1,  1", lines);
            Assert.Contains("   1,  BEAM,  1,  3, 1, 2, 0, 0,  0,  2,  5, 0, 2", lines);
            // The header gives the vertex count 3, taken from the nine coordinates. The vertex
            // lines that follow use three decimals with no leading zero.
            int wall = Array.IndexOf(lines, "2, WALL, 2, 4, 3, 2, 1");
            Assert.Equal(new[] { "   .000, .000, .000", "   5.000, .000, .000", "   5.000, .000, 2.000" }, lines.Skip(wall + 1).Take(3));
            Assert.Contains("   1,  000011,  000001", lines);
            Assert.Contains("   7,  111111, 8 9,  ", lines);
        }

        [Fact]
        public void ReadsEachBlockAndFailsOnAMalformedRow()
        {
            string[] original = Data("original.MSR"), revised = Data("revised.RMS");
            var nodes = new DataNodeList();
            // The original reader returns a table keyed by number, as the element reader below
            // shows.
            Assert.Equal(3, nodes.ReadOriginalMSCmd(ref original).Count);
            Assert.Equal(6.5, ((Node)nodes.ReadRevisedMSCmd(ref revised)[1]).cx);

            var elements = new DataElementList();
            Hashtable read = elements.ReadOriginalMSCmd(ref original);
            var truss = (Element)read[3];
            Assert.Equal(ElementType.TRUSS, truss.type);
            Assert.Equal(new double[] { 0, 0, 3, 6, 4, 3 }, truss.Cord);
            var wall = (Element)read[4];
            Assert.Equal(ElementType.WALL, wall.type);
            // Twelve values: four wall vertices of three coordinates each.
            Assert.Equal(new double[] { 0, 0, 0, 6, 0, 0, 6, 0, 3, 0, 0, 3 }, wall.Cord);
            // Both readers take a plate alike: its vertex count, and no angle from its sub-division width.
            var revisedWall = elements.ReadRevisedMSCmd(ref original).Cast<Element>().Single(e => e.iEL == 4);
            // For a plate, iN1 holds the vertex count and iN2 is zero.
            Assert.Equal(new[] { 4, 0, 4, 0 }, new[] { wall.iN1, wall.iN2, revisedWall.iN1, revisedWall.iN2 });
            Assert.Equal(0, revisedWall.angle);
            // The floor's vertex lines are taken with it.
            ArrayList revisedElements = elements.ReadRevisedMSCmd(ref revised);
            Assert.Equal(new[] { 1, 2, 5, 6 }, revisedElements.Cast<Element>().Select(e => e.iEL));
            // Element 6's three vertex lines give nine coordinates.
            Assert.Equal(9, ((Element)revisedElements[3]).Cord.Length);

            var materials = new DataMaterialList();
            var steel = (Material)materials.ReadOriginalMSCmd(ref original)[1];
            Assert.Equal(MaterialType.STEEL, steel.type);
            Assert.Equal(275, steel.fy);

            var results = new DataResultsList().ReadRevisedMSCmd(ref revised);
            var row = (AnalysisResults)Assert.Single(results);
            Assert.Equal(120, row.AxialComp);
            Assert.Equal("19mm", row.CompStudType);

            var map = new DataRevitMSMappingList();
            map.ReadOriginalMSCmd(ref revised);
            Assert.Equal("FLOOR", ((RevitMSElementMap)map.RevitMSMappingList[9003]).m_sMSType);
            Assert.Equal(3, map.RevitMSMappingList.Count);

            // A malformed row fails the read instead of leaving a shortened table.
            string[] bad = { "*ELEMENT", "   1, BEAM, 1, 1, 1, 2, 0, 0, 0, 0, 1, 1, 1", "   7, BEAM, 1, 1, not-a-number, 2, 0, 0, 0, 0, 1, 1, 1" };
            // "not-a-number" in a node column must throw rather than skip the row.
            Assert.Throws<FormatException>(() => elements.ReadOriginalMSCmd(ref bad));
            Assert.Throws<FormatException>(() => elements.ReadRevisedMSCmd(ref bad));
        }

        [Fact]
        public void DiffsNodesMaterialsAndElementsWithSplitMembers()
        {
            string[] original = Data("original.MSR"), revised = Data("revised.RMS");
            var nodes = new DataNodeList();
            nodes.ReadOriginalMSCmd(ref original);
            nodes.ReadRevisedMSCmd(ref revised);
            var materials = new DataMaterialList();
            materials.ReadOriginalMSCmd(ref original);
            materials.ReadRevisedMSCmd(ref revised);
            // A diff leaves the originals whole, so a second one gives the same answer.
            for (int pass = 0; pass < 2; pass++)
            {
                // Order: edits, then new items, then deletes. The second pass proves the first
                // left the originals unchanged.
                Assert.Equal(new[] { "2 Edit", "4 New", "3 Delete" }, nodes.DiffOfOrigAndRevisedNodeMS().Cast<Node>().Select(n => n.iNo + " " + n.Flag));
                Assert.Equal(new[] { "1 Edit", "3 New", "2 Delete" }, materials.DiffOfOrigAndRevisedMaterialMS().Cast<Material>().Select(m => m.iMAT + " " + m.Flag));
            }
            // A deleted material is reported as it was read.
            var deleted = materials.DiffOfOrigAndRevisedMaterialMS().Cast<Material>().Last();
            // Key 2 of the original table is the material reported as deleted.
            var read = (Material)materials.OrigMSList[2];
            Assert.Equal(new object[] { read.dataOption, read.tUnit, read.Plast }, new object[] { deleted.dataOption, deleted.tUnit, deleted.Plast });

            var elements = new DataElementList();
            elements.ReadOriginalMSCmd(ref original);
            elements.ReadRevisedMSCmd(ref revised);
            // Passed by ref with key 1. With it, split holds element 1 as Edit and 4 as Delete,
            // while the main result still ends with 1 Edit.
            var members = new Hashtable { { 1, new NorbeviaMember(1, 4) } };
            ArrayList split;
            for (int pass = 0; pass < 2; pass++)
            {
                var changed = elements.DiffOfOrigAndRevisedElementMS(ref members, out split).Cast<Element>().Select(e => e.iEL + " " + e.Flag).ToList();
                Assert.Equal(new[] { "1 Edit", "4 Delete" }, split.Cast<Element>().Select(e => e.iEL + " " + e.Flag));
                Assert.Equal(new[] { "5 New", "6 New", "3 Delete", "1 Edit" }, changed);
            }
        }

        [Fact]
        public void UiCultureComesFromTheRegistryAndRevitStringsNeedRevit()
        {
            CultureInfo before = Thread.CurrentThread.CurrentUICulture;
            // The key is under LocalMachine, so the test needs write access there. The finally
            // block puts back whatever value was there before.
            RegistryKey key = Registry.LocalMachine.CreateSubKey(@"Software\Autodesk\Revit\Norbevia Link 2008");
            object earlier = key.GetValue("CultureId");
            try
            {
                // LCID 1036 is French (France), so the UI culture must become fr-FR.
                key.SetValue("CultureId", 1036);
                Assert.True(LocalizationUtilities.setUICulturePerRegistrySetting());
                Assert.Equal("fr-FR", Thread.CurrentThread.CurrentUICulture.Name);
                LocalizationUtilities.initializeRevitString();
                // Outside Revit, initializeRevitString leaves these strings null.
                Assert.Null(LocalizationUtilities.csWind);
                Assert.Null(LocalizationUtilities.csStructuralFraming);
            }
            finally
            {
                Thread.CurrentThread.CurrentUICulture = before;
                if (earlier == null)
                    key.DeleteValue("CultureId");
                else
                    key.SetValue("CultureId", earlier);
                key.Close();
            }
        }
    }
}
