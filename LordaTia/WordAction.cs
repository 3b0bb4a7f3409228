/*
 * Performs one Word action, chosen by the first line of WordActions.txt. The remaining lines hold
 * that action's parameters, which each case method reads by position (contents[1], contents[2] and
 * so on). The lines go through Identifier symbol replacement first. Actions insert images, file
 * paths, titles and tables, paste with cursor options, change settings, save and reopen the
 * document, or hand the content to VScrollPrint or CalculationWizard. Several actions hide Word
 * while they work, and main shows it again afterwards, also on error.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Word = Microsoft.Office.Interop.Word;
using Forms = System.Windows.Forms;

namespace LordaTia
{
    partial class WordAction
    {
        private Image image;
        private Print print;
        private string line;
        private string[] contents;

        public WordAction() 
        {
            image = new Image();
            print = new Print();
        }

        public void main()
        {
            try
            {
                ReadWrite read = new ReadWrite();
                contents = read.fromFile("WordActions.txt");
                // This also rewrites the parameter lines, such as paths, so any code text in them,
                // like "m2" or "*", is converted as well.
                Identifier identifier = new Identifier(contents);
                contents = identifier.replaceLines();
                line = contents[0];

                // Trimmed so surrounding spaces do not stop a match. Code 6 and any code not
                // listed do nothing beyond showing Word again.
                switch (line.Trim())
                {
                    case "1":
                        // Insert - Information
                        // Common Key #1
                        case1();                        
                        break;
                    case "3":
                        // Insert - Title Photo
                        // Common Key #3
                        case3();                        
                        break;
                    case "4":
                        // Insert - Punch List
                        // Common Key #4
                        case4();
                        break;
                    case "5":
                        //Insert - File Path 
                        //Common Key #5
                        case5();
                        break;
                    case "6":
                        // Insert - Wizard Selection
                        // Common Key #6                        
                        break;
                    case "7":
                        // Formatting Stickers
                        // Common Key #7
                        case7();                        
                        break;
                    case "8":
                        // Formatting - Paste Position
                        // Common Key #8
                        case8();
                        break;
                    case "9":
                        // Formatting - Store/Change Settings
                        // Common Key #9
                        case9();
                        break;
                    case "10":
                        // Formatting - Save As
                        // Common Key #10
                        case10();                        
                        break;
                    case "11":
                        // Master Key Table
                        // Common Key #11
                        case11();
                        break;
                    case "12":
                    // Codes 12 and 13 start the same wizard.
                    case "13":
                        case13();
                        break;
                    case "14":
                        typeColumnInformation();                    
                        break;
                }                                                
                // Reached after every action, so Word hidden by case7, 8, 11 or 13 is shown again.
                Selection.wordVisible(true);
            }
            catch (Exception e)
            {
                // Make word visible when running through the main thread
                Selection.wordVisible(true);
                Log.write(e, "WordAction_main()");
            }
        }

        // Case3: Insert - Title Photo
        private void case3()
        {
            // Uses the fixed file BMPFILE.BMP under ReadWrite.PROG_DATA, with no existence check,
            // unlike case4.
            image.addImage(filePath(""));
        }

        // Case4: Insert - Punchlist
        private void case4()
        {
            // contents[2] is the image path; an empty path or a missing file is skipped without
            // any message.
            string path = contents[2];

            if (path != "")
            {
                if (File.Exists(path))
                {
                    image.addImage(path);
                }
            }
        }
        
        // Case5: Insert - File Location
        private void case5()
        {
            // contents[1] is printed only when contents[2] is "0", framed by line breaks and a
            // folder sign.
            if (contents[2] == "0")
            {
                line = "\r\n📂 " + contents[1] + "\r\n";
                print.fileLocation(line);
            }
        }
        
        // Case7: Insert - Sticker Dimmensions
        private void case7()
        {
            Selection.wordVisible(false);
            TableRange tr = new TableRange();
            // Passes all lines, the action code included, to the table builder.
            tr.typeThirteen(contents);
        }

        // Case8: Paste as Before
        private void case8()
        {
            Selection.wordVisible(false);

            // Each flag counts as set when it is "1". Collapse to start wins if both are set; with
            // neither, Paste replaces the current selection.
            string chkCursorBef = contents[1].Trim();
            string chkCursorAft = contents[2].Trim();
            string chkRemove = contents[3].Trim();

            // Saved before the paste for the restore at the end.
            int selStart = Selection.get().Start;
            int selEnd = Selection.get().End;

            //Sets the beginning or ending of the selection
            //The start and end values are adjusted if the new range starts or ends outside the range.
            if (chkCursorBef == "1")
            {
                object objStart = Word.WdCollapseDirection.wdCollapseStart;
                Selection.get().Collapse(ref objStart);
            }
            else if (chkCursorAft == "1")
            {
                object objEnd = Word.WdCollapseDirection.wdCollapseEnd;
                Selection.get().Collapse(ref objEnd);
            }

            Selection.get().Paste();
            if (chkRemove == "1")
            {
                // Removes one character before the insertion point after the paste.
                Selection.get().TypeBackspace();
            }

            if (chkCursorAft == "1")
            {
                // Done only when pasting after the selection: text added past the old end does not
                // move the saved positions, so they select the original text again.
                Selection.get().Start = selStart;
                Selection.get().End = selEnd;
            }
        }

        // Case9: Store/Change Settings
        private void case9()
        {
            // Option "3" changes the logo and option "4" opens the cover page dialog; any other
            // value does nothing.
            string option = contents[2];

            if (option == "3")
            {
                Logo.changeLogo(false);
            }
            else if (option == "4")
            {
                CoverPage cv = new CoverPage();
                cv.ShowDialog();
            }
        }

        // Case10: Save functionality
        private void case10()
        {
            //If not saved before, show save as e since.SaveAs() will not work if file doesn't exist
            if (Globals.ThisDocument.FullName == Globals.ThisDocument.Name)
            {
                // -1 is OK; a cancelled Save As leaves the document as it is, unsaved and open.
                if ((Globals.ThisDocument.Application as Microsoft.Office.Interop.Word.Application).Dialogs[Microsoft.Office.Interop.Word.WdWordDialog.wdDialogFileSaveAs].Show() != -1)
                    return;
            }

            object unused = "";
            object trueval = true;
            object falseval = false;
            // Captured before Close, so the same path can be used to reopen the document.
            object filename = Globals.ThisDocument.FullName;
            object lineending = Microsoft.Office.Interop.Word.WdLineEndingType.wdCRLF;
            // The document keeps the file format it has, so its extension still fits.
            object formattype = Globals.ThisDocument.SaveFormat;
            object compatibiltyMode = Microsoft.Office.Interop.Word.WdCompatibilityMode.wdCurrent;
            object encoding = Microsoft.Office.Core.MsoEncoding.msoEncodingAutoDetect;
            // Saves to the document's own path and format. By position, the arguments turn on
            // AddToRecentFiles and pass CRLF line endings, automatic encoding and the current
            // compatibility mode.
            Globals.ThisDocument.SaveAs2(ref filename, ref formattype,
                    ref falseval, ref unused, ref trueval, ref unused, ref falseval, ref falseval,
                    ref trueval, ref trueval, ref falseval, ref encoding, ref falseval, ref falseval,
                    ref lineending, ref falseval, ref compatibiltyMode);

            //Get startpoint of active doc           
            int selStart = Selection.get().Start;

            //Close active document
            object doNotSaveChanges = Microsoft.Office.Interop.Word.WdSaveOptions.wdSaveChanges;
            object originalFormat = System.Reflection.Missing.Value;
            object routeDocument = System.Reflection.Missing.Value;
            // Closes with wdSaveChanges, then reopens the file from the path captured earlier;
            // selStart was read before this point.
            Globals.ThisDocument.Close(ref doNotSaveChanges, ref originalFormat, ref routeDocument);

            //Reopen the Word doc                       
            Microsoft.Office.Interop.Word.Documents doc1;
            doc1 = Globals.ThisDocument.Application.Documents;

            object documents = System.Reflection.Missing.Value;
            object objMissing = System.Reflection.Missing.Value;
            object objMissing1 = System.Reflection.Missing.Value;
            object objMissing2 = System.Reflection.Missing.Value;
            object objMissing3 = System.Reflection.Missing.Value;
            object objMissing4 = System.Reflection.Missing.Value;
            object objMissing5 = System.Reflection.Missing.Value;
            object objMissing6 = System.Reflection.Missing.Value;
            object objMissing7 = System.Reflection.Missing.Value;
            object objMissing8 = System.Reflection.Missing.Value;
            object objMissing9 = System.Reflection.Missing.Value;
            object objMissing10 = System.Reflection.Missing.Value;
            object objMissing11 = System.Reflection.Missing.Value;
            object objMissing12 = System.Reflection.Missing.Value;
            object objMissing13 = System.Reflection.Missing.Value;
            // Only the file name is given; every other Open argument is Missing, so Word's
            // defaults apply.
            doc1.Open(ref filename, ref documents, ref objMissing,
                ref objMissing1, ref objMissing2, ref objMissing3,
                ref objMissing4, ref objMissing5, ref objMissing6,
                ref objMissing7, ref objMissing8, ref objMissing9,
                ref objMissing10, ref objMissing11, ref objMissing12,
                ref objMissing13);

            //Set focus at the start of the original doc
            //In order to scroll down automatically and screen isn't jumping here and there
            Selection.get().Start = selStart;
        }

        // Case 11: Master Key Tables
        private void case11()
        {
            Selection.wordVisible(false);
            // currentRow counts cells within the row being built, from 1 to 5, not table rows. The
            // header row is contents[1] plus four tabs, which makes the table five columns wide.
            int currentRow = 1;
              // Insert - Tables
                // Row 1
                string tableText = contents[1] + "\t\t\t\t" + "\r\n";
            
                // 5 Cells
                string[] new_content = contents[2].Split('|');
                // Every fifth cell ends with a newline and the rest with a tab, so "a|b|c|d|e|f"
                // becomes "a\tb\tc\td\te", a line break, then "f\t". A final row shorter than five
                // cells is left with a trailing tab.
                for (int index = 0; index < new_content.Length; index++)
                {
                    if (currentRow % 5 != 0)
                    {
                        tableText = tableText + new_content[index] + "\t";
                        currentRow = currentRow + 1;
                    }
                    else 
                    {
                        tableText = tableText + new_content[index] + Environment.NewLine;
                        currentRow = 1;
                    }
                }
                TableRange table2 = new TableRange();
                table2.typeEleven(tableText);
        }

        // Case 13: Start newtech wizard
        private void case13()
        {
            Selection.wordVisible(false);
            // contents[2] to [4] hold the title, the hidden text and the cover image path, each
            // trimmed; an empty title or path skips that part.
            string documentTitle = contents[2].Trim();
            string textContent = contents[3].Trim();
            string imagePath = contents[4].Trim();
            
            if(documentTitle != "")
            {
                print.titleA(documentTitle);
            }
            
            // Text Content, typed as hidden text
            Selection.get().Font.Hidden = 1;
            // The text is typed hidden at size 1, then hidden is turned off and the size set to 12
            // for whatever follows.
            Selection.get().Font.Size = 1;
            Selection.get().TypeText(textContent);
            Selection.get().Font.Hidden = 0;
            Selection.get().Font.Size = 12;
            Selection.paragraph(1);

            // Cover Image
            if (imagePath != "")
            {
                if (File.Exists(imagePath))
                {
                    image.addImage(imagePath);
                }
                else 
                {
                    // A path that is given but not found leads to Selection.paragraph(2) instead
                    // of the image.
                    Selection.paragraph(2);
                }
            }

            // The wizard starts after the title, hidden text and cover image are in place.
            CalculationWizard wiz = new CalculationWizard();
            wiz.main();
        }

        // Case 14: Start columns wizard
        private void typeColumnInformation()
        {
            VScrollPrint vs = new VScrollPrint(contents);
            vs.main();
        }

        // Type Twelve Cell Contents
        private void typeTwelveCellContents()
        {
            // Fills rows 3 to 8 of the first table in the selection: labels go in rows 3, 5 and 7
            // and pictures in the rows below them. Column 1 holds the major axis with BMPFILE0 to
            // 2, and column 2 the minor axis with BMPFILE3 to 5.
            Selection.get().Tables [1].Cell(3, 1).Range.Text = "Shear Force: Major Axis";
            Selection.get().Tables [1].Cell(3, 2).Range.Text = "Shear Force: Minor Axis";
            Selection.get().Tables [1].Cell(4, 1).Range.InlineShapes.AddPicture(filePath("0"));
            Selection.get().Tables [1].Cell(4, 2).Range.InlineShapes.AddPicture(filePath("3"));
            Selection.get().Tables [1].Cell(5, 1).Range.Text = "Bending Moment: Major Axis";
            Selection.get().Tables [1].Cell(5, 2).Range.Text = "Bending Moment: Minor Axis";
            Selection.get().Tables [1].Cell(6, 1).Range.InlineShapes.AddPicture(filePath("1"));
            Selection.get().Tables [1].Cell(6, 2).Range.InlineShapes.AddPicture(filePath("4"));
            Selection.get().Tables [1].Cell(7, 1).Range.Text = "Deflected Shape: Major Axis";
            Selection.get().Tables [1].Cell(7, 2).Range.Text = "Deflected Shape: Minor Axis";
            Selection.get().Tables [1].Cell(8, 1).Range.InlineShapes.AddPicture(filePath("2"));
            Selection.get().Tables [1].Cell(8, 2).Range.InlineShapes.AddPicture(filePath("5"));
        }

        private string filePath(string imageNumber = "")
        {          
            // For example, "4" gives PROG_DATA\RenleDor\BMPFILE4.BMP, and the default "" gives
            // BMPFILE.BMP.
            return Path.Combine(ReadWrite.PROG_DATA, "RenleDor\\BMPFILE" + imageNumber + ".BMP");
        }      
    }
}
