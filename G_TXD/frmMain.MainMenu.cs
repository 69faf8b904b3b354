/*
 * Drives the main form's menus and context menus. It builds the "copy to" submenus from the open
 * archives and copies the selected textures from the active tab into another archive, skipping any
 * whose lowercase name is already there. It also flips the selected textures, finds the language
 * files and relabels every caption from the chosen one. Each remaining menu click is passed to a
 * form method. All of this shares txdArchives, whose entries line up with the tabs of
 * archivesTabControl, so archivesTabControl.SelectedIndex is always used as the index of the
 * active archive. The code also shares the language lookup, the settings store and lngFiles.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Drawing;
using System.Text;
using System.Resources;
using System.Diagnostics;
using CommonTools;
using TXD;

namespace G_TXD
{
    public partial class frmMain : Form
    {
        #region Framework Functions
        /// <summary>
        /// Rebuilds both "copy to" submenus, one in the main menu and one in the context menu, with
        /// an entry for every open archive except the selected tab. Each entry is wired to copyTo.
        /// Clearing first stops old entries piling up across calls. For example, with tabs A, B and
        /// C open and B selected, both submenus list A and C. The submenus show the tabs as they
        /// were when this last ran.
        /// </summary>
        private void generateMenu()
        {
            copyToToolStripMenuItem.DropDownItems.Clear();
            copyToToolStripMenuItem1.DropDownItems.Clear();

            // With no archives open there is nothing to copy, so both submenus are disabled and
            // left empty.
            if (!ArchivesOpen())
            {
                copyToToolStripMenuItem.Enabled = false;
                copyToToolStripMenuItem1.Enabled = false;
                return;
            }

            // A single open archive has no other archive to copy into, so the submenus are
            // disabled here as well.
            if (txdArchives.Length == 1)
            {
                copyToToolStripMenuItem.Enabled = false;
                copyToToolStripMenuItem1.Enabled = false;
                return;
            }

            copyToToolStripMenuItem.Enabled = true;
            copyToToolStripMenuItem1.Enabled = true;

            for (int i = 0; i < txdArchives.Length; i++)
            {
                if (i != archivesTabControl.SelectedIndex)
                {
                    // The caption is the tab title, and copyOver later finds the target by
                    // matching this text. If two tabs share a title, the first of them is used.
                    ToolStripMenuItem tempItem = new ToolStripMenuItem(txdArchives[i].Tab.Title);
                    tempItem.Click += new EventHandler(copyTo);
                    copyToToolStripMenuItem.DropDownItems.Add(tempItem);

                    // A separate item is made for the second menu because a ToolStripItem can
                    // belong to only one ToolStrip at a time.
                    tempItem = new ToolStripMenuItem(txdArchives[i].Tab.Title);
                    tempItem.Click += new EventHandler(copyTo);
                    copyToToolStripMenuItem1.DropDownItems.Add(tempItem);
                }
            }
        }

        /// <summary>
        /// Copies the textures selected in the active tab into the archive whose tab title equals
        /// destFile. It collects the selected indexes and blanks out any whose LowerTextureName
        /// already exists in the destination. It then packs the rest into finalcopyFrom and grows
        /// the destination array. New TXDTexture objects built from the source textures are
        /// appended. Finally it flags and relists the destination, raises its TextureCount, reloads
        /// the source archive and writes a status message. If no tab title matches, nothing
        /// happens.
        /// </summary>
        public void copyOver(string destFile)
        {
            // locate dest file
            int destNum = -1;
            // A linear search by title, stopping at the first match.
            for (int i = 0; i < txdArchives.Length; i++)
            {
                if (destFile == txdArchives[i].Tab.Title)
                {
                    destNum = i;
                    break;
                }
            }

            // check we actually found it :P
            if (destNum != -1)
            {
                // The list item's Index is used directly as an index into TextureArchive.Textures,
                // so this relies on list item i showing texture i.
                int[] copyFrom = new int[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count];
                for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count; i++)
                {
                    copyFrom[i] = txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index;
                }

                // check for doubles and eliminate them
                int duplicatecount = 0;
                // Every selected texture is compared with every destination texture by lowercase
                // name. On a match the slot is set to -1. The -1 test stops a blanked slot being
                // used as an array index. Example: with selections [2, 5], where texture 5's name
                // is already in the destination, copyFrom becomes [2, -1] and duplicatecount
                // becomes 1.
                for (int i = 0; i < copyFrom.Length; i++)
                {
                    for (int j = 0; j < txdArchives[destNum].TextureArchive.Textures.Length; j++)
                    {
                        if (copyFrom[i] != -1 && txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[copyFrom[i]].LowerTextureName == txdArchives[destNum].TextureArchive.Textures[j].LowerTextureName)
                        {
                            duplicatecount++;
                            copyFrom[i] = -1;
                        }
                    }
                }

                // The new array is sized as the selection minus the duplicates, and p walks it as
                // the surviving indexes are copied across. Continuing the example, [2, -1] becomes
                // finalcopyFrom [2].
                int[] finalcopyFrom = new int[copyFrom.Length - duplicatecount];
                int p = 0;
                for (int i = 0; i < copyFrom.Length; i++)
                {
                    if (copyFrom[i] != -1)
                    {
                        finalcopyFrom[p] = copyFrom[i];
                        p++;
                    }
                }

                // copy selected files to dest
                int destIndex = 0;
                // The old length is captured before increaseTextureArray is called. The loop below
                // writes slots from this position onward, one per copied texture. For example, a
                // destination with 10 textures receiving 2 copies gets them in slots 10 and 11.
                destIndex = txdArchives[destNum].TextureArchive.Textures.Length;
                txdArchives[destNum].TextureArchive.increaseTextureArray(finalcopyFrom.Length);

                for (int i = 0; i < finalcopyFrom.Length; i++)
                {
                    // Each slot gets a new TXDTexture built from the source texture and the
                    // renderer's device.
                    txdArchives[destNum].TextureArchive.Textures[destIndex] = new TXDTexture(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[finalcopyFrom[i]], renderer.Device);
                    destIndex++;
                }

                // flag changes and relist files
                txdArchives[destNum].ChangesMade = true;
                // ChangesMade marks the destination as modified, and populateList redraws its
                // list. TextureCount is a short, so the unchecked cast wraps the sum if it passes
                // 32767.
                txdArchives[destNum].populateList();
                txdArchives[destNum].TextureArchive.TextureCount = (short)(txdArchives[destNum].TextureArchive.TextureCount + (short)finalcopyFrom.Length);

                // reload file
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.loadFile(renderer.Device, txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Offset);
                SBMain.Text = txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count.ToString() + " " + language.getValue("0273");
            }
        }

        /// <summary>
        /// Flips each selected texture in the active tab. The texture's image, width and height are
        /// passed to the archive's flipTexture, and its result replaces TextureImage. Passing true
        /// flips vertically; the horizontal handlers pass false. The method returns quietly when no
        /// archive is open or nothing is selected.
        /// </summary>
        private void flipTextures(bool vertically)
        {
            if (!ArchivesOpen())
            {
                return;
            }

            if (!filesSelected())
            {
                return;
            }

            int count = 0;
            // As in copyOver, the list item's Index is used as the texture index.
            for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count; i++)
            {

                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.flipTexture(
                    txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage,
                    txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].Width, 
                    txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].Height,
                    vertically);
                count++;
            }

            // count goes up once per loop pass, so it equals the number of selected items.
            SBMain.Text = (count).ToString() + " " + language.getValue("0345");
        }

        /// <summary>
        /// Scans the language folder beside the executable for *.lng files. It creates a language
        /// menu item for each one and records its display name and path in lngFiles. Resetting
        /// lngFiles first means a rescan starts from an empty list. The first two lines of each
        /// file are read as key=value pairs.
        /// </summary>
        private void readLanguages()
        {
            DirectoryInfo directory = new DirectoryInfo(Application.StartupPath + @"\language\");
            lngFiles = new lngFileRef[0];

            foreach (FileInfo file in directory.GetFiles("*.lng"))
            {
                ToolStripMenuItem thisItem;

                // read language file to get language name
                StreamReader reader = new StreamReader(file.FullName);
                string line = "";
                string[] parameters;

                // The first line gives the display name: it is the text after the first '=', up to
                // any second '='. For example, a line such as "name=Deutsch" gives "Deutsch". A
                // first line with no '=' makes parameters[1] throw here, and nothing catches it.
                line = reader.ReadLine();
                parameters = line.Split('=');
                // The item's caption is the same string stored as the lngFiles name, and
                // switchLanguageEvent relies on that to find the file.
                thisItem = new ToolStripMenuItem(parameters[1]);
                lngFiles = incLangFiles(lngFiles);
                lngFiles[lngFiles.Length - 1] = new lngFileRef(parameters[1], file.FullName);

                // The second line names an icon file in the language\icons folder.
                line = reader.ReadLine();
                parameters = line.Split('=');
                // If the second line has no '=', the exception is swallowed and the item simply
                // has no icon. A missing icon file also leaves the item without an icon.
                try
                {
                    if (File.Exists(Application.StartupPath + @"\language\icons\" + parameters[1]))
                    {
                        thisItem.Image = Image.FromFile(Application.StartupPath + @"\language\icons\" + parameters[1]);
                    }
                }
                catch (IndexOutOfRangeException)
                {
                }
                // The reader is closed before the item is added, so the file is not held open
                // while the menu is in use.
                reader.Close();
                thisItem.Click += new EventHandler(this.switchLanguageEvent);
                languageToolStripMenuItem.DropDown.Items.Add(thisItem);
            }
        }

        /// <summary>
        /// Decodes bytes as UTF-16 little-endian, the default of UnicodeEncoding. For example,
        /// bytes 0x41 0x00 give "A".
        /// </summary>
        public static string FromUnicodeByteArray(byte[] characters)
        {
            UnicodeEncoding encoding = new UnicodeEncoding();
            return encoding.GetString(characters);
        }
        #endregion
        #region Language Array Handling
        /// <summary>
        /// Returns a new array one element longer, with the original entries copied into the same
        /// positions. The last slot is left null for the caller to fill. For example, a 2-entry
        /// array becomes 3 entries, and readLanguages writes the new file into index 2.
        /// </summary>
        private lngFileRef[] incLangFiles(lngFileRef[] originalArray)
        {
            lngFileRef[] newArray = new lngFileRef[originalArray.Length + 1];

            for (int i = 0; i < originalArray.Length; i++)
            {
                newArray[i] = originalArray[i];
            }
            return newArray;
        }
        #endregion
        #region Events
        /// <summary>
        /// The sender is the clicked ToolStripMenuItem, and its ToString gives its Text. That Text
        /// is the target tab title built by generateMenu, and it is passed on to copyOver.
        /// </summary>
        private void copyTo(object sender, EventArgs e)
        {
            if (!filesSelected())
            {
                return;
            }

            copyOver(sender.ToString());
        }

        /// <summary>
        /// Finds the lngFiles entry whose name equals the clicked item's caption and applies the
        /// first match. A caption with no matching entry changes nothing.
        /// </summary>
        private void switchLanguageEvent(object sender, EventArgs e)
        {
            for (int i = 0; i < lngFiles.Length; i++)
            {
                if (sender.ToString() == lngFiles[i].Name)
                {
                    setLanguage(lngFiles[i].File);
                    break;
                }
            }
        }
        #endregion event functions

        /// <summary>
        /// Loads the chosen language file into the language lookup, then rewrites the status bar,
        /// every main-menu and context-menu caption, and the property labels. The list column
        /// headers of every open archive are rewritten too. It also stores the file choice in
        /// settings.
        /// </summary>
        private void setLanguage(string languageFile)
        {
            language = new settingsFile(languageFile);

            // check language file exists
            if (!File.Exists(languageFile))
            {
                // The warning does not stop the method, so the relabelling below still runs
                // against the lookup just created.
                MessageBox.Show("Your language file is missing, Please use update to download langauge files", "G-TXD", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            // menu items
            SBMain.Text = language.getValue("menuName") + " " + language.getValue("0083") + " " + language.getValue("author");

            // Only the part after the last backslash is stored under "language", not the full
            // path.
            settings.setValue("language", commonTools.getLastSection(languageFile, '\\'));
            fileToolStripMenuItem.Text = language.getValue("0000");
            newToolStripMenuItem.Text = language.getValue("0006");
            openToolStripMenuItem.Text = language.getValue("0007");
            openRecentToolStripMenuItem.Text = language.getValue("0008");
            saveToolStripMenuItem.Text = language.getValue("0256");
            saveAsToolStripMenuItem.Text = language.getValue("0224");
            saveAllToolStripMenuItem.Text = language.getValue("0212");
            closeToolStripMenuItem.Text = language.getValue("0009");
            closeAllToolStripMenuItem.Text = language.getValue("0233");
            exitToolStripMenuItem.Text = language.getValue("0012");

            editToolStripMenuItem.Text = language.getValue("0001");
            gameVersionToolStripMenuItem.Text = language.getValue("0234");
            findToolStripMenuItem.Text = language.getValue("0013");
            selectionToolStripMenuItem.Text = language.getValue("0235");
            selectAllToolStripMenuItem.Text = language.getValue("0215");
            selectNoneToolStripMenuItem.Text = language.getValue("0216");
            invertToolStripMenuItem2.Text = language.getValue("0214");

            commandsToolStripMenuItem.Text = language.getValue("0002");
            addToolStripMenuItem.Text = language.getValue("0029");
            extractToolStripMenuItem.Text = language.getValue("0030");
            quickExtractToolStripMenuItem.Text = language.getValue("0031");
            extractAllToolStripMenuItem.Text = language.getValue("0236");
            copyToToolStripMenuItem.Text = language.getValue("0237");
            replaceToolStripMenuItem.Text = language.getValue("0034");
            deleteToolStripMenuItem.Text = language.getValue("0032");
            templatesToolStripMenuItem.Text = language.getValue("0238");
            addToTemplatesToolStripMenuItem.Text = language.getValue("0239");
            addFromTemplatesToolStripMenuItem.Text = language.getValue("0240");

            editToolStripMenuItem1.Text = language.getValue("0001");
            invertToolStripMenuItem.Text = language.getValue("0241");
            generateMipMapsToolStripMenuItem.Text = language.getValue("0198");
            flipToolStripMenuItem.Text = language.getValue("0342");
            flipHorizontallyToolStripMenuItem.Text = language.getValue("0343");
            flipVerticallyToolStripMenuItem.Text = language.getValue("0344");

            // The Texture, Alpha and Texture+Alpha entries exist under several submenus (extract,
            // quick extract, edit, invert). Each copy takes the same key.
            textureToolStripMenuItem.Text = language.getValue("0160");
            textureToolStripMenuItem1.Text = language.getValue("0160");
            textureToolStripMenuItem6.Text = language.getValue("0160");
            textureToolStripMenuItem2.Text = language.getValue("0160");
            alphaToolStripMenuItem.Text = language.getValue("0242");
            alphaToolStripMenuItem1.Text = language.getValue("0242");
            alphaToolStripMenuItem6.Text = language.getValue("0242");
            alphaToolStripMenuItem2.Text = language.getValue("0242");
            textureAlphaToolStripMenuItem.Text = language.getValue("0243");
            textureAlphaToolStripMenuItem1.Text = language.getValue("0243");

            toolsToolStripMenuItem.Text = language.getValue("0003");
            steveMTXDListToolStripMenuItem.Text = language.getValue("0244");
            dFFToolStripMenuItem.Text = language.getValue("0245");
            archiveConverterToolStripMenuItem.Text = language.getValue("0246");
            archiveMergeToolStripMenuItem.Text = language.getValue("0247");
            compressAllTexturesToolStripMenuItem.Text = language.getValue("0283");

            optionsToolStripMenuItem.Text = language.getValue("0004");
            languageToolStripMenuItem.Text = language.getValue("0039");
            styleToolStripMenuItem.Text = language.getValue("0040");
            gridLinesToolStripMenuItem.Text = language.getValue("0248");
            autoLastOpenedToolStripMenuItem.Text = language.getValue("0044");
            confirmFileDeleteToolStripMenuItem.Text = language.getValue("0045");
            showExtraInfoToolStripMenuItem.Text = language.getValue("0278");
            setImageEditorToolStripMenuItem.Text = language.getValue("0249");
            associateWithTXDFilesToolStripMenuItem.Text = language.getValue("0250"); 
            invertMouseToolStripMenuItem.Text = language.getValue("0318");
            resetToolStripMenuItem.Text = language.getValue("0287");

            helpToolStripMenuItem.Text = language.getValue("0005");
            helpToolStripMenuItem1.Text = language.getValue("0005");
            updateToolStripMenuItem.Text = language.getValue("0049");
            feedbackToolStripMenuItem.Text = language.getValue("0121");
            aboutToolStripMenuItem.Text = language.getValue("0050");

            propertiesGB.Text = language.getValue("0252");
            textureNameLabel.Text = language.getValue("0175");
            alphaNameLabel.Text = language.getValue("0177");
            alphaUsedCheckbox.Text = language.getValue("0180");
            // The wrap labels share one text with an axis letter appended, and the mipmap label
            // always shows level 0.
            wrapLabelU.Text = language.getValue("0253") + " U";
            wrapLabelV.Text = language.getValue("0253") + " V";
            mipmapLabel.Text = language.getValue("0254") + " 0";

            SBDisplayMixture.Text = language.getValue("0251");
            SBDisplayAlpha.Text = language.getValue("0242");
            SBGames.Text = language.getValue("0234");
            SBDisplay.Text = language.getValue("0255");

            // language for open archives

            if (txdArchives != null && txdArchives.Length != 0)
            {
                // Each open archive's list has its first three column headers renamed, so each
                // list must have at least three columns.
                for (int i = 0; i < txdArchives.Length; i++)
                {
                    txdArchives[i].ListViewControl.Columns[0].Text = language.getValue("0160");
                    txdArchives[i].ListViewControl.Columns[1].Text = language.getValue("0161");
                    txdArchives[i].ListViewControl.Columns[2].Text = language.getValue("0062");
                }
                // The count shown is the texture array length of the selected tab.
                SBCount.Text = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures.Length.ToString() + " " + language.getValue("0024");
            }
            else
            {
                SBCount.Text = "0 " + language.getValue("0024");
            }

            // update context menus
            addToolStripMenuItem1.Text = language.getValue("0029");
            extractToolStripMenuItem1.Text = language.getValue("0030");
            quickExtractToolStripMenuItem1.Text = language.getValue("0031");
            extractAllToolStripMenuItem1.Text = language.getValue("0236");
            copyToToolStripMenuItem1.Text = language.getValue("0237");
            replaceToolStripMenuItem1.Text = language.getValue("0034");
            deleteToolStripMenuItem1.Text = language.getValue("0032");
            templatesToolStripMenuItem1.Text = language.getValue("0238");
            addToTemplatesToolStripMenuItem1.Text = language.getValue("0239");
            addFromTemplatesToolStripMenuItem1.Text = language.getValue("0240");

            editToolStripMenuItem2.Text = language.getValue("0001");
            invertToolStripMenuItem1.Text = language.getValue("0241");
            addAlphaToolStripMenuItem1.Text = language.getValue("0279");
            generateMipMapsToolStripMenuItem1.Text = language.getValue("0198");
            selectionToolStripMenuItem1.Text = language.getValue("0235");
            selectAllToolStripMenuItem1.Text = language.getValue("0212");
            selectNoneToolStripMenuItem1.Text = language.getValue("0213");
            invertSelectionToolStripMenuItem.Text = language.getValue("0214");
            flipToolStripMenuItem1.Text = language.getValue("0342");
            flipHorizontallyToolStripMenuItem1.Text = language.getValue("0343");
            flipVerticallyToolStripMenuItem1.Text = language.getValue("0344");

            // These are the context-menu copies of the Texture, Alpha and Texture+Alpha entries
            // relabelled above.
            textureToolStripMenuItem3.Text = language.getValue("0160");
            textureToolStripMenuItem4.Text = language.getValue("0160");
            textureToolStripMenuItem7.Text = language.getValue("0160");
            textureToolStripMenuItem5.Text = language.getValue("0160");
            alphaToolStripMenuItem3.Text = language.getValue("0242");
            alphaToolStripMenuItem4.Text = language.getValue("0242");
            alphaToolStripMenuItem7.Text = language.getValue("0242");
            alphaToolStripMenuItem5.Text = language.getValue("0242");
            textureAlphaToolStripMenuItem3.Text = language.getValue("0243");
            textureAlphaToolStripMenuItem4.Text = language.getValue("0243");

            saveToolStripMenuItem1.Text = language.getValue("0256");
            saveAsToolStripMenuItem1.Text = language.getValue("0224");
            saveAllToolStripMenuItem1.Text = language.getValue("0212");
            closeToolStripMenuItem1.Text = language.getValue("0009");
            closeAllToolStripMenuItem1.Text = language.getValue("0233");
        }

        private void newToolStripMenuItem_Click(object sender, EventArgs e)
        {
            createNewArchive();
        }

        private void openToolStripMenuItem_Click(object sender, EventArgs e)
        {
            openFile();
        }

        private void recent1ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The caption of the recent-file item is what openRecent receives, so the caption must
            // hold what openRecent needs to reopen that file. The nine handlers below work the
            // same way for their own item.
            openRecent(recent1ToolStripMenuItem.Text);
        }

        private void recent2ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            openRecent(recent2ToolStripMenuItem.Text);
        }

        private void recent3ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            openRecent(recent3ToolStripMenuItem.Text);
        }

        private void recent4ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            openRecent(recent4ToolStripMenuItem.Text);
        }

        private void recent5ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            openRecent(recent5ToolStripMenuItem.Text);
        }

        private void recent6ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            openRecent(recent6ToolStripMenuItem.Text);
        }

        private void recent7ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            openRecent(recent7ToolStripMenuItem.Text);
        }

        private void recent8ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            openRecent(recent8ToolStripMenuItem.Text);
        }

        private void recent9ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            openRecent(recent9ToolStripMenuItem.Text);
        }

        private void recent10ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            openRecent(recent10ToolStripMenuItem.Text);
        }

        private void saveToolStripMenuItem_Click(object sender, EventArgs e)
        {
            saveArchive();
        }

        private void saveAsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            saveAs();
        }

        private void saveAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            saveAll();
        }

        private void closeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Closes only the archive at the selected tab's index.
            closeArchive(archivesTabControl.SelectedIndex);
        }

        private void closeAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (!ArchivesOpen())
            {
                return;
            }

            // checkChanges runs while every archive is still intact, before any of them is
            // disposed.
            checkChanges();
            for (int i = 0; i < txdArchives.Length; i++)
            {
                txdArchives[i].Dispose();
            }
            // The empty array replaces the disposed entries so that ArchivesOpen and the tab
            // rebuild see no archives.
            txdArchives = new Archive[0];
            populateTabs();
        }

        private void exitToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.Close();
        }


        private void gTA3ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The game menu items pass 0, 1 and 2 to setGameType, in the order they appear in
            // these handlers.
            setGameType(0);
        }

        private void viceCityToolStripMenuItem_Click(object sender, EventArgs e)
        {
            setGameType(1);
        }

        private void sanAndreasToolStripMenuItem_Click(object sender, EventArgs e)
        {
            setGameType(2);
        }

        private void findToolStripMenuItem_Click(object sender, EventArgs e)
        {
            search();
        }

        private void selectAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (!ArchivesOpen())
            {
                return;
            }

            // Selects every item in the active tab's list.
            for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count; i++)
            {
                txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[i].Selected = true;
            }
        }

        private void selectNoneToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (!ArchivesOpen())
            {
                return;
            }

            // Clears the selection of every item in the active tab's list.
            for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count; i++)
            {
                txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[i].Selected = false;
            }
        }

        private void invertToolStripMenuItem2_Click(object sender, EventArgs e)
        {
            if (!ArchivesOpen())
            {
                return;
            }

            // Toggles each item's selection, so selected items become unselected and the rest
            // become selected.
            for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count; i++)
            {
                if (!txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[i].Selected)
                {
                    txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[i].Selected = true;
                }
                else
                {
                    txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[i].Selected = false;
                }
            }
        }

        private void addToolStripMenuItem_Click(object sender, EventArgs e)
        {
            addTextures();
        }

        private void extractToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The extract submenu entries choose texture, alpha or both; the parent entry's handler
        /// does nothing itself.
        /// </summary>
        private void textureToolStripMenuItem_Click(object sender, EventArgs e)
        {
            extractTextures();
        }

        private void alphaToolStripMenuItem_Click(object sender, EventArgs e)
        {
            extractAlphas();
        }

        private void textureAlphaToolStripMenuItem_Click(object sender, EventArgs e)
        {
            extractBoth();
        }

        private void quickExtractToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// The quick-extract submenu entries choose texture, alpha or both, in the same way as the
        /// extract submenu.
        /// </summary>
        private void textureToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            quickExtractTextures();
        }

        private void alphaToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            quickExtractAlphas();
        }

        private void textureAlphaToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            quickExtractBoth();
        }

        private void extractAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            extractAll();
        }

        private void replaceToolStripMenuItem_Click(object sender, EventArgs e)
        {
            replaceTextures();
        }

        private void deleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            deleteTextures();
        }

        private void addToTemplatesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            addToTemplates();
        }

        private void addFromTemplatesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            addFromTemplates();
        }

        private void textureToolStripMenuItem6_Click(object sender, EventArgs e)
        {
            editTextures();
        }

        private void alphaToolStripMenuItem6_Click(object sender, EventArgs e)
        {
            editAlphas();
        }

        private void flipHorizontallyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            flipTextures(false);
        }

        private void flipVerticallyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            flipTextures(true);
        }

        private void addAlphaToolStripMenuItem_Click(object sender, EventArgs e)
        {
            addAlpha();
        }

        private void generateMipMapsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            genMipMaps();
        }

        private void invertToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        private void textureToolStripMenuItem2_Click(object sender, EventArgs e)
        {
            invertTextures();
        }

        private void alphaToolStripMenuItem2_Click(object sender, EventArgs e)
        {
            invertAlphas();
        }

        private void stepTXDToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        private void steveMTXDListToolStripMenuItem_Click(object sender, EventArgs e)
        {
            importSteveList();
        }

        private void dFFToolStripMenuItem_Click(object sender, EventArgs e)
        {
            dffChecker();
        }

        private void archiveConverterToolStripMenuItem_Click(object sender, EventArgs e)
        {
            convertArchives();
        }

        private void archiveMergeToolStripMenuItem_Click(object sender, EventArgs e)
        {
            mergeArchives();
        }

        private void compressAllTexturesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            compressAll();
        }

        /// <summary>
        /// Clears all six style check marks so that only the one set afterwards stays checked.
        /// </summary>
        private void uncheckStyles()
        {
            blueToolStripMenuItem.Checked = false;
            silverToolStripMenuItem.Checked = false;
            blackToolStripMenuItem.Checked = false;
            office2003ToolStripMenuItem.Checked = false;
            iDE2005ToolStripMenuItem.Checked = false;
            plainToolStripMenuItem.Checked = false;
        }

        /// <summary>
        /// Every style handler follows the same steps: clear the checks, apply the visual style to
        /// the tab control, store a code from "1" to "6" under "style", and check its own item.
        /// Here Office2007Blue is stored as "1".
        /// </summary>
        private void blueToolStripMenuItem_Click(object sender, EventArgs e)
        {
            uncheckStyles();
            archivesTabControl.Style = Crownwood.DotNetMagic.Common.VisualStyle.Office2007Blue;
            settings.setValue("style", "1");
            blueToolStripMenuItem.Checked = true;
        }

        private void silverToolStripMenuItem_Click(object sender, EventArgs e)
        {
            uncheckStyles();
            archivesTabControl.Style = Crownwood.DotNetMagic.Common.VisualStyle.Office2007Silver;
            settings.setValue("style", "2");
            silverToolStripMenuItem.Checked = true;
        }

        private void blackToolStripMenuItem_Click(object sender, EventArgs e)
        {
            uncheckStyles();
            archivesTabControl.Style = Crownwood.DotNetMagic.Common.VisualStyle.Office2007Black;
            settings.setValue("style", "3");
            blackToolStripMenuItem.Checked = true;
        }

        private void office2003ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            uncheckStyles();
            archivesTabControl.Style = Crownwood.DotNetMagic.Common.VisualStyle.Office2003;
            settings.setValue("style", "4");
            office2003ToolStripMenuItem.Checked = true;
        }

        private void iDE2005ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            uncheckStyles();
            archivesTabControl.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005;
            settings.setValue("style", "5");
            iDE2005ToolStripMenuItem.Checked = true;
        }

        private void plainToolStripMenuItem_Click(object sender, EventArgs e)
        {
            uncheckStyles();
            archivesTabControl.Style = Crownwood.DotNetMagic.Common.VisualStyle.Plain;
            settings.setValue("style", "6");
            plainToolStripMenuItem.Checked = true;
        }

        private void gridLinesToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        private void autoLastOpenedToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Stores the item's current Checked state as "true" or "false". The check mark is not
            // toggled here.
            settings.setValue("continue", autoLastOpenedToolStripMenuItem.Checked ? "true" : "false");
        }

        private void confirmFileDeleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            settings.setValue("confirmDelete", confirmFileDeleteToolStripMenuItem.Checked ? "true" : "false");
        }

        /// <summary>
        /// The check mark is toggled by hand, and the setting, the renderer's ExtraInformation and
        /// the check mark change together.
        /// </summary>
        private void showExtraInfoToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (showExtraInfoToolStripMenuItem.Checked == true)
            {
                settings.setValue("extraInfo", "false");
                renderer.ExtraInformation = false;
                showExtraInfoToolStripMenuItem.Checked = false;
            }
            else
            {
                settings.setValue("extraInfo", "true");
                renderer.ExtraInformation = true;
                showExtraInfoToolStripMenuItem.Checked = true;
            }
        }

        private void addingScanToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Same manual toggle as above, but only the setting and the check mark change; the
        /// renderer is not touched here.
        /// </summary>
        private void invertMouseToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (invertMouseToolStripMenuItem.Checked == true)
            {
                invertMouseToolStripMenuItem.Checked = false;
                settings.setValue("invertMouse", "false");
            }
            else
            {
                invertMouseToolStripMenuItem.Checked = true;
                settings.setValue("invertMouse", "true");
            }
        }

        private void resetToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Puts the window back to a fixed position and size and resets the splitter between
            // its two panels.
            this.Left = 40;
            this.Top = 109;
            this.Height = 640;
            this.Width = 870;
            splitContainer1.SplitterDistance = 342;
        }

        private void setImageEditorToolStripMenuItem_Click(object sender, EventArgs e)
        {
            setImageEditor();
        }

        private void associateWithTXDFilesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Registers the .txd extension with the executable in the startup folder through
            // FileExtension. It then records "fileType" as true in settings and reports this on
            // the status bar.
            FileExtension fe1 = new FileExtension("G-TXD", "GTA Texture Archive", Application.StartupPath + @"\G-TXD.exe");
            fe1.SetExtension(".txd");
            settings.setValue("fileType", "true");
            SBMain.Text = language.getValue("0288");
        }

        private void helpToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            // Opens the help file beside the executable through the shell's default handler.
            System.Diagnostics.Process.Start(Application.StartupPath + @"\help\g-txd.chm");
        }

        private void updateToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        private void feedbackToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Opens the feedback page through the shell's default handler.
            System.Diagnostics.Process.Start("http://www.tools-author.example/gtools/feedback/");
        }

        private void aboutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Builds the About text from the version field and localized strings. The using block
            // disposes the dialog once its modal display closes.
            using (About fAbout = new About("G-TXD\r\nVersion " + version + "\r\n" + language.getValue("c0") + " / " + language.getValue("c1") + " 2006 Sample Author\r\nSample Team\r\nwww.tools-author.example\r\n\r\n" + language.getValue("0225")))
            {
                fAbout.ShowDialog();
            }
        }

        private void addToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            addTextures();
        }

        /// <summary>
        /// Unlike the main menu's Extract entry, clicking the context menu's Extract entry itself
        /// runs the texture extraction.
        /// </summary>
        private void extractToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            extractTextures();
        }

        private void textureToolStripMenuItem3_Click(object sender, EventArgs e)
        {
            extractTextures();
        }

        private void alphaToolStripMenuItem3_Click(object sender, EventArgs e)
        {
            extractAlphas();
        }

        private void textureAlphaToolStripMenuItem3_Click(object sender, EventArgs e)
        {
            extractBoth();
        }

        /// <summary>
        /// Clicking the context menu's Quick Extract entry itself runs the texture quick
        /// extraction.
        /// </summary>
        private void quickExtractToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            quickExtractTextures();
        }

        private void textureToolStripMenuItem4_Click(object sender, EventArgs e)
        {
            quickExtractTextures();
        }

        private void alphaToolStripMenuItem4_Click(object sender, EventArgs e)
        {
            quickExtractAlphas();
        }

        private void textureAlphaToolStripMenuItem4_Click(object sender, EventArgs e)
        {
            quickExtractBoth();
        }

        private void extractAllToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            extractAll();
        }

        private void replaceToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            replaceTextures();
        }

        private void deleteToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            deleteTextures();
        }

        private void addToTemplatesToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            addToTemplates();
        }

        private void addFromTemplatesToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            addFromTemplates();
        }

        private void invertToolStripMenuItem1_Click(object sender, EventArgs e)
        {
        }

        private void textureToolStripMenuItem5_Click(object sender, EventArgs e)
        {
            invertTextures();
        }

        private void alphaToolStripMenuItem5_Click(object sender, EventArgs e)
        {
            invertAlphas();
        }

        private void addAlphaToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            addAlpha();
        }

        private void generateMipMapsToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            genMipMaps();
        }

        /// <summary>
        /// A second handler with the same effect as the one above, so either wiring runs
        /// genMipMaps.
        /// </summary>
        private void generateMipMapsToolStripMenuItem1_Click_1(object sender, EventArgs e)
        {
            genMipMaps();
        }

        /// <summary>
        /// The context-menu flip entries reuse flipTextures, passing false for horizontal and true
        /// for vertical, as the main menu does.
        /// </summary>
        private void flipHorizontallyToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            flipTextures(false);
        }

        private void flipVerticallyToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            flipTextures(true);
        }
    }
}
