/*
 * Builds an exporter from five command blocks (stories, grid lines, elements, frame releases and
 * rigid links) and writes it to the path in the first argument. Each block is made from three
 * strings and then filled by its own add method. The program then loads the second and third
 * arguments as lines. Node, element and material lists each read the original lines, then the
 * revised ones, and return what differs. Analysis results come from the revised lines alone, and a
 * Revit-to-MS mapping is listed last.
 */
using System;
using System.Collections;
using System.IO;
using Revit.MS;

namespace RevitMSExample
{
    /// <summary>
    /// Writes a small model as an exchange file, then reads an original and a revised exchange file
    /// and prints what changed. Arguments: the file to write, the original file, the revised file.
    /// </summary>
    class Program
    {
        static void Main(string[] args)
        {
            RevitToMS exporter = new RevitToMS(0.3048);
            MSCmdStory stories = new MSCmdStory("STORY", "stories", "; name, level, diaphragm, id");
            stories.addStory("Ground", 0, true, 101);
            stories.addStory("First", 10, true, 102);
            MSCmdGridLine grid = new MSCmdGridLine("GRIDLINE", "grid lines", "; name, x1, x2, y1, y2");
            grid.addGridLine("A", 0, 20, 0, 0);
            grid.addGridLine("1", 0, 0, 0, 15);
            MSCmdElement elements = new MSCmdElement("ELEMENT", "elements", "; no, type, mat, pro, n1, n2, angle, coordinates");
            elements.addElement(ElementType.BEAM, 1, 1, 1, 2, 0, new double[] { 0, 0, 10, 20, 0, 10 });
            elements.addElement(ElementType.BEAM, 1, 1, 2, 3, 0, new double[] { 20, 0, 10, 20, 15, 10 });
            elements.addElement(ElementType.WALL, 2, 2, 2, 1, new double[] { 0, 0, 0, 20, 0, 0, 20, 0, 10, 0, 0, 10 });
            MSCmdFrameRls releases = new MSCmdFrameRls("FRAME-RLS", "releases", "; element, end i, end j");
            releases.addFrameRls(1, true, "000011", 0, 0, 0, 0, 0, 0, "000011", 0, 0, 0, 0, 0, 0, "");
            MSCmdRigidLink links = new MSCmdRigidLink("RIGIDLINK", "rigid links", "; master, dof, slaves, group");
            links.addRigidLink(1, 4);
            exporter.addCmd(stories);
            exporter.addCmd(grid);
            exporter.addCmd(elements);
            exporter.addCmd(releases);
            exporter.addCmd(links);
            // All three arguments are needed. With only one, the model file is still written here,
            // and then reading args[1] throws IndexOutOfRangeException.
            exporter.writeFile(args[0]);
            Console.WriteLine("wrote " + args[0]);

            // Each file is read once, and the same two arrays are handed to every list below.
            string[] original = File.ReadAllLines(args[1]);
            string[] revised = File.ReadAllLines(args[2]);

            DataNodeList nodes = new DataNodeList();
            nodes.ReadOriginalMSCmd(ref original);
            nodes.ReadRevisedMSCmd(ref revised);
            foreach (Node n in nodes.DiffOfOrigAndRevisedNodeMS())
                Console.WriteLine("node {0} {1} ({2}, {3}, {4})", n.iNo, n.Flag, n.cx, n.cy, n.cz);

            DataElementList elems = new DataElementList();
            elems.ReadOriginalMSCmd(ref original);
            elems.ReadRevisedMSCmd(ref revised);
            // The member table is keyed by the integer 1 and passed by ref into the element diff,
            // together with the split list that the diff fills through out.
            Hashtable members = new Hashtable();
            members.Add(1, new NorbeviaMember(1, 4));
            ArrayList split;
            foreach (Element e in elems.DiffOfOrigAndRevisedElementMS(ref members, out split))
                Console.WriteLine("element {0} {1} {2}", e.iEL, e.type, e.Flag);
            // Elements that come back in split are printed after the changed elements, each with
            // its number and flag.
            foreach (Element e in split)
                Console.WriteLine("split member element {0} {1}", e.iEL, e.Flag);

            DataMaterialList materials = new DataMaterialList();
            materials.ReadOriginalMSCmd(ref original);
            materials.ReadRevisedMSCmd(ref revised);
            foreach (Material m in materials.DiffOfOrigAndRevisedMaterialMS())
                Console.WriteLine("material {0} {1} {2}", m.iMAT, m.mName, m.Flag);

            DataResultsList results = new DataResultsList();
            // Results have no original to compare against; each AnalysisResults is read from the
            // revised lines and printed with its member number and stud details.
            foreach (AnalysisResults r in results.ReadRevisedMSCmd(ref revised))
                Console.WriteLine("results member {0}: axial {1} / {2}, studs {3} {4}", r.IMem, r.AxialComp, r.AxialTen, r.CompNoOfStuds, r.CompStudType);

            DataRevitMSMappingList map = new DataRevitMSMappingList();
            map.ReadOriginalMSCmd(ref revised);
            // Each entry's Value is cast to RevitMSElementMap, so a value of any other type in the
            // mapping table would throw InvalidCastException.
            foreach (DictionaryEntry entry in map.RevitMSMappingList)
            {
                RevitMSElementMap item = (RevitMSElementMap)entry.Value;
                Console.WriteLine("Revit {0} -> {1} {2}", item.m_idRevitElementID, item.m_sMSType, item.m_iMSNumber);
            }
        }
    }
}
