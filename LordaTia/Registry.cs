/*
 * Reads five title-block lines from the current user's registry key Software\RenleDor\Settings08,
 * falling back to built-in defaults, and splits the fifth line into a sixth. It then writes all
 * six into matching custom properties of the active Word document and refreshes header fields.
 * getAndUpdateFields runs the whole sequence: registry read, placeholder substitution, split,
 * property write, then header update, which is skipped when the instance was built for a cover
 * page. Separately, updateGUID makes an eight-hex-digit identifier, stores it in the registry and
 * replaces the document's PowerPadGUID property with it.
 */
using System;
using Microsoft.Win32;
using Microsoft.Office.Interop.Word;
using System.Windows.Forms;
using System.IO;
using Microsoft.Office.Core;

namespace LordaTia
{
    class Registry
    {
        //declare strings to hold title block info
        private string T1, T2, T3, T4, T5, T6;

        // The title block's five lines as they stand until the user stores their own.
        internal static readonly string[] TitleBlockDefaults =
        {
            "RenleDor PowerPad", "Example Engineering Services Limited", "1 Example Street, Sampletown",
            "Example County EX1 2AB", "Tel : +44 (0000) 000000          Fax : +44 (0000) 000001"
        };

        //declare booleans to  indicate when user is printing cover page only
        private bool coverPage = false;

        //class constructors
        public Registry()
        {

        }

        /// <summary>
        /// With coverPage true, updateTitleBlock does nothing, so the properties still get the new
        /// values but no header fields are refreshed.
        /// </summary>
        public Registry(bool coverPage)
        {
            this.coverPage = coverPage;
        }

        /// <summary>
        /// An empty argument becomes the RenleDor folder under the common application-data folder.
        /// A missing directory only shows a message, and the path is still returned.
        /// </summary>
        public string getDirectoryPath(string directoryPath)
        {
            try
            {
                if (directoryPath == "")
                {
                    directoryPath = System.IO.Path.Combine(
                                   Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "RenleDor");

                }

                if (!Directory.Exists(directoryPath))
                {
                    MessageBox.Show("Cannot find " + directoryPath);
                }



            }
            catch (Exception e)
            {
                MessageBox.Show("Error occurred in RenleDor directory: " + Environment.NewLine + e.Message);
                Log.write(e, "Registry_getDirectoryPath()");

            }

            return directoryPath;
        }

        public string[] getAndUpdateFields()
        {
            string path = getDirectoryPath("");
            // The path is empty only if an exception occurred before the combined path was
            // assigned. In that case the registry read and the placeholder substitution are both
            // skipped.
            if (path != "")
            {
                // CreateSubKey opens the key, or creates it if absent. GetValue returns the
                // supplied default when the value name is missing.
                T1 = getRegistryValue("Settings08", "T1", TitleBlockDefaults[0]);
                T2 = getRegistryValue("Settings08", "T2", TitleBlockDefaults[1]);
                T3 = getRegistryValue("Settings08", "T3", TitleBlockDefaults[2]);
                T4 = getRegistryValue("Settings08", "T4", TitleBlockDefaults[3]);
                T5 = getRegistryValue("Settings08", "T5", TitleBlockDefaults[4]);

                setDefaltValues();
            }

            // The split must follow the registry read and come before the property write, so that
            // T5 and T6 reach the document already separated.
            setT6Value();
            setDocumentProperties();
            string[] titleBlock = { T1, T2, T3, T4, T5, T6 };
            return titleBlock;
        }

        public static string getRegistryValue(string key, string value, string defaultValue)
        {
            using (RegistryKey rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\RenleDor\\" + key))
            {
                return rk.GetValue(value, defaultValue).ToString();
            }

        }

        /// <summary>
        /// This fires only while T1 still equals the shipped default. It then replaces all five
        /// lines with instructions, leaving T5 empty.
        /// </summary>
        private void setDefaltValues()
        {
            if (T1 == "RenleDor PowerPad")
            {
                T1 = "RenleDor User Company";
                T2 = "To place your details here, please copy your custom";
                T3 = "user title block file to the RenleDor";
                T4 = "application directory.";
                T5 = "";
            }
        }

        private void setT6Value()
        {
            // The separator is ten spaces. For example, a T5 of "Tel : 1          Fax : 2" becomes
            // T5 "Tel : 1" and T6 "Fax : 2", because Substring(index) keeps the spaces and Trim
            // removes them.
            string breaker = "          ";
            int index = T5.IndexOf(breaker);

            // Without the separator, T6 keeps its earlier value, which is null on a fresh
            // instance.
            if (index != -1)
            {
                T6 = T5.Substring(index).Trim();
                T5 = T5.Substring(0, index);
            }
        }

        private void setDocumentProperties()
        {
            dynamic properties = Globals.ThisDocument.Application.ActiveDocument.CustomDocumentProperties;

            // Only properties already present in the document under the names T1 to T6 are
            // changed; none are added.
            foreach (dynamic property in properties)
            {
                switch (property.Name)
                {
                    case "T1":
                        property.Value = T1;
                        break;
                    case "T2":
                        property.Value = T2;
                        break;
                    case "T3":
                        property.Value = T3;
                        break;
                    case "T4":
                        property.Value = T4;
                        break;
                    case "T5":
                        property.Value = T5;
                        break;
                    case "T6":
                        property.Value = T6;
                        break;
                }

            }

            // The refresh runs last so that updated fields read the values just written.
            updateTitleBlock();
        }

        public void updateTitleBlock()
        {
            if (!coverPage)
            {
                // The selection is collapsed to the document start, moved to the next page, and
                // that page's header is opened. WholeStory and Fields.Update then refresh the main
                // document's fields.
                Globals.ThisDocument.Application.Selection.Start = 0;
                Globals.ThisDocument.Application.Selection.End = 0;
                Globals.ThisDocument.Application.Browser.Target = WdBrowseTarget.wdBrowsePage;
                Globals.ThisDocument.Application.Browser.Next();
                Globals.ThisDocument.Application.ActiveWindow.View.SeekView = WdSeekView.wdSeekCurrentPageHeader;

                Globals.ThisDocument.Application.Selection.WholeStory();
                Globals.ThisDocument.Application.ActiveDocument.Fields.Update();

                Globals.ThisDocument.Application.ActiveWindow.View.SeekView = WdSeekView.wdSeekMainDocument;


                // Back in the main view, the code browses one page further and updates only that
                // page's header fields, then returns and advances once more.
                Globals.ThisDocument.Application.Browser.Target = WdBrowseTarget.wdBrowsePage;
                Globals.ThisDocument.Application.Browser.Next();

                Globals.ThisDocument.Application.ActiveWindow.View.SeekView =
                            WdSeekView.wdSeekCurrentPageHeader;

                Globals.ThisDocument.Application.Selection.HeaderFooter.Range.Fields.Update();

                Globals.ThisDocument.Application.ActiveWindow.View.SeekView =
                        WdSeekView.wdSeekMainDocument;

                Globals.ThisDocument.Application.Browser.Next();


            }
        }

        public void updateGUID()
        {
            string guid = generateGUID();
            // The registry copy is written before the document property is replaced.
            setRegistryValue("Settings08", "PowerPadDocGUID", guid);
            dynamic properties = Globals.ThisDocument.Application.ActiveDocument.CustomDocumentProperties;
            // The existing property is deleted first so that Add does not meet a property of the
            // same name.
            if (getDocumentPropertyValue("PowerPadGUID") != null)
            {
                properties["PowerPadGUID"].Delete();
            }

            properties.Add("PowerPadGUID", false, MsoDocProperties.msoPropertyTypeString, guid, Type.Missing);
        }

        public void setRegistryValue(string keyName, string valueName, string value)
        {
            // A null or empty value writes nothing and leaves any earlier registry value in place.
            if (!String.IsNullOrEmpty(value))
            {
                using (RegistryKey rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\\RenleDor\\" + keyName))
                {
                    rk.SetValue(valueName, value);
                }
            }
        }

        private string generateGUID()
        {
            string guid = "";

            Random rnd = new Random();

            // Each of the eight draws lies between 0 and 15 and is formatted with "X" as one
            // uppercase hex digit, so 10 gives "A".
            for (int i = 0; i < 8; i++)
            {
                int cInt = rnd.Next(0, 16);

                string c = cInt.ToString("X");
                guid += c;
            }

            return guid;
        }

        /// <summary>
        /// Returns the first property with this name as text, or null when there is none.
        /// </summary>
        private string getDocumentPropertyValue(string propertyName)
        {
            dynamic properties = Globals.ThisDocument.Application.ActiveDocument.CustomDocumentProperties;

            foreach (dynamic property in properties)
            {
                if (property.Name == propertyName)
                {
                    return property.Value.ToString();
                }
            }

            return null;
        }
    }
}
