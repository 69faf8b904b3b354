/*
 * Manages the main window's open texture archives: reading settings, opening, creating, saving,
 * converting and closing archives, and editing the textures in them. Each open archive is an
 * Archive held in the txdArchives array, and tab page i of archivesTabControl shows
 * txdArchives[i]. The array grows and shrinks by copying, and populateTabs rebuilds the tabs so
 * that this pairing holds. Most actions work on txdArchives[archivesTabControl.SelectedIndex] and
 * on selectedTexture, and check ArchivesOpen and filesSelected first. They then set ChangesMade,
 * refresh the status bar and property panel through updateProperties and updateArchiveProperties,
 * and report in SBMain with strings from language.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Resources;
using System.Windows.Forms;
using TXD;


namespace G_TXD
{
    public partial class frmMain : Form
    {
        #region General Functions
        /// <summary>
        /// Restores menu check marks and view options from saved settings, then fills the
        /// recent-files menu. Each flag counts only when its stored value is exactly the string
        /// "true", so any other text leaves the item in its default state. This step should run
        /// before resumeWork, which reads the check mark on autoLastOpenedToolStripMenuItem that is
        /// set here.
        /// </summary>
        private void readSettings()
        {
            if (settings.getValue("continue") == "true") { autoLastOpenedToolStripMenuItem.Checked = true; }
            if (settings.getValue("confirmDelete") == "true") { confirmFileDeleteToolStripMenuItem.Checked = true; }
            if (settings.getValue("gridLines") == "true") { gridLinesToolStripMenuItem.Checked = true; }
            if (settings.getValue("extraInfo") == "true") { showExtraInfoToolStripMenuItem.Checked = true; renderer.ExtraInformation = true; }
            if (settings.getValue("invertMouse") == "true") { invertMouseToolStripMenuItem.Checked = true; }
            // When the fileType setting is on, the .txd extension is registered against this
            // executable on every start, not just once.
            if (settings.getValue("fileType") == "true") { CommonTools.FileExtension fileExtension = new CommonTools.FileExtension("G-TXD", "GTA Texture Archive", Application.StartupPath + "\\G-TXD.exe"); fileExtension.SetExtension(".txd"); }
            // The legal text opens only on a first run and only if the file exists. firstRun is
            // cleared after it has opened, so a missing file leaves the flag set and the check
            // runs again on the next start.
            if (settings.getValue("firstRun") == "true" && File.Exists(Application.StartupPath + "\\base\\legal\\G-TXD.txt")) { Process.Start(Application.StartupPath + "\\base\\legal\\G-TXD.txt"); settings.setValue("firstRun", "false"); }
            if (settings.getValue("debug") == "true") { debugToolStripMenuItem.Visible = true; }
            // The style number selects both the menu check mark and the tab control's visual
            // style. Values outside 1 to 6 change neither, and text that is not a number makes
            // Convert.ToInt32 throw FormatException.
            switch (Convert.ToInt32(settings.getValue("style")))
            {
                case 1: blueToolStripMenuItem.Checked = true; archivesTabControl.Style = Crownwood.DotNetMagic.Common.VisualStyle.Blue; break;
                case 2: silverToolStripMenuItem.Checked = true; archivesTabControl.Style = Crownwood.DotNetMagic.Common.VisualStyle.Silver; break;
                case 3: blackToolStripMenuItem.Checked = true; archivesTabControl.Style = Crownwood.DotNetMagic.Common.VisualStyle.Black; break;
                case 4: office2003ToolStripMenuItem.Checked = true; archivesTabControl.Style = Crownwood.DotNetMagic.Common.VisualStyle.Office2003; break;
                case 5: iDE2005ToolStripMenuItem.Checked = true; archivesTabControl.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE2005; break;
                case 6: plainToolStripMenuItem.Checked = true; archivesTabControl.Style = Crownwood.DotNetMagic.Common.VisualStyle.Plain; break;
            }
            populateRecentFileListing();
        }

        /// <summary>
        /// Reopens the recent files when auto-continue is checked. The "recent" setting holds a
        /// count N, and the paths are read from the keys recent1 to recentN. For example, with
        /// recent = 3 the keys recent1, recent2 and recent3 are tried in that order. Missing files
        /// set the status text and the loop moves on. Files that are already open are only brought
        /// to the front by isOpen.
        /// </summary>
        private void resumeWork()
        {
            if (autoLastOpenedToolStripMenuItem.Checked)
            {
                int recentx = Convert.ToInt32(settings.getValue("recent"));
                string recentFile = "";
                // The loop bound is recentx + 1 because the keys are numbered from 1. A count of 0
                // reads no keys.
                for (int x = 1; x < recentx + 1; x++)
                {
                    recentFile = settings.getValue("recent" + x);
                    if (File.Exists(recentFile))
                    {
                        if (!this.isOpen(recentFile, true))
                        {
                            // The array grows by one slot and the new archive fills the last slot.
                            // Its tab is added last, so tab index Length - 1 is the page that
                            // matches the new archive.
                            txdArchives = increaseArchiveArray(txdArchives);
                            txdArchives[txdArchives.Length - 1] = new Archive(recentFile, 0, this, this.renderer.Device);
                            this.archivesTabControl.TabPages.Add(txdArchives[txdArchives.Length - 1].Tab);
                            this.archivesTabControl.TabPages[this.txdArchives.Length - 1].Selected = true;
                        }
                    }
                    else
                        SBMain.Text = language.getValue("0101");
                }
            }
        }

        /// <summary>
        /// Finds an open archive whose path matches the given file, ignoring case; surrounding
        /// spaces are trimmed from the argument only. The loop index is also used as the tab index,
        /// which relies on tabs and array being in the same order. With highLight set, the matching
        /// tab becomes the selected one. A null array means nothing is open.
        /// </summary>
        private bool isOpen(string file, bool highLight)
        {
            if (txdArchives == null)
                return false;
            file = file.ToLower().Trim();
            for (int openArchive = 0; openArchive < txdArchives.Length; openArchive++)
            {
                if (file == txdArchives[openArchive].TextureArchive.ArchiveFile.ToLower())
                {
                    if (highLight)
                        this.archivesTabControl.TabPages[openArchive].Selected = true;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Shows the open dialog with multi-select on and passes every chosen path to
        /// openFileCheck. The directory of the first chosen file is saved as lastOpenPath so the
        /// next dialog starts there. Multiselect is set again on each call because setImageEditor
        /// turns it off on the same dialog.
        /// </summary>
        private void openFile()
        {
            openFileDialog1.Title = language.getValue("0270");
            openFileDialog1.FileName = "";
            openFileDialog1.Multiselect = true;
            openFileDialog1.Filter = "TXD Archive|*.txd";
            openFileDialog1.InitialDirectory = settings.getValue("lastOpenPath");
            DialogResult openResult = openFileDialog1.ShowDialog();
            if (openResult != DialogResult.Cancel)
            {
                settings.setValue("lastOpenPath", commonTools.getDirectoryFromPath(openFileDialog1.FileNames[0]));
                for (int x = 0; x < openFileDialog1.FileNames.Length; x++)
                {
                    openFileCheck(openFileDialog1.FileNames[x]);
                }
            }
            else
                SBMain.Text = language.getValue("0271");
        }

        /// <summary>
        /// Opens one path as a new tab unless it is already open. Paths that are empty or do not
        /// end in .txd, ignoring case and surrounding spaces, are skipped without any message. A
        /// new archive is added to the recent list, becomes the selected tab, and has its first
        /// texture shown.
        /// </summary>
        private void openFileCheck(string file)
        {
            if (file != "" && file.ToLower().Trim().EndsWith(".txd"))
            {
                if (!isOpen(file, true))
                {
                    txdArchives = increaseArchiveArray(txdArchives);
                    txdArchives[txdArchives.Length - 1] = new Archive(file, 0, this, this.renderer.Device);
                    this.archivesTabControl.TabPages.Add(txdArchives[txdArchives.Length - 1].Tab);
                    this.archivesTabControl.TabPages[this.txdArchives.Length - 1].Selected = true;
                    addRecent(file);
                    SBMain.Text = language.getValue("0056");
                    // selectedTexture is reset because the previous index may not exist in the new
                    // archive.
                    selectedTexture = 0;
                    updateProperties();
                    updateArchiveProperties();
                }
                else
                    SBMain.Text = language.getValue("0060");
            }
        }

        /// <summary>
        /// Returns a copy of the array with one more empty slot at the end, for the caller to fill.
        /// When txdArchives is null it returns a single-slot array. Existing entries keep their
        /// indices, so existing tabs still line up with the array.
        /// </summary>
        private Archive[] increaseArchiveArray(Archive[] originalArray)
        {
            if (txdArchives == null)
            {
                return new Archive[1];
            }
            Archive[] newArray = new Archive[originalArray.Length + 1];
            for (int x = 0; x < originalArray.Length; x++)
            {
                newArray[x] = originalArray[x];
            }
            return newArray;
        }

        /// <summary>
        /// Returns a copy that is one element shorter, with the entry at deadIndex left out and
        /// later entries moved down. For example, [A, B, C] with deadIndex 1 becomes [A, C]; offset
        /// counts only the entries that are kept. deadIndex must be a valid index, or the loop
        /// would write past the end of the shorter array and throw IndexOutOfRangeException.
        /// </summary>
        private Archive[] removeArchiveFromArray(Archive[] originalArray, int deadIndex)
        {
            Archive[] newArray = new Archive[originalArray.Length - 1];
            int offset = 0;
            for (int x = 0; x < originalArray.Length; x++)
            {
                if (deadIndex != x)
                {
                    newArray[offset] = originalArray[x];
                    offset++;
                }
            }
            return newArray;
        }

        /// <summary>
        /// Sets the game icon on the status bar and the game menu, and the texture count, for the
        /// selected archive. With nothing open or no tab selected, the count shows 0. GTA3HD uses
        /// the GTA3 icon. A game type that matches no case leaves the previous icon in place.
        /// </summary>
        private void updateArchiveProperties()
        {
            if (txdArchives == null || txdArchives.Length == 0 || archivesTabControl.SelectedIndex == -1)
            {
                SBCount.Text = "0 " + language.getValue("0024");
                return;
            }
            switch (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.GameType)
            {
                case (int)GameTypeEnum.GTA3:
                    SBGames.Image = SBGameGTA3.Image;
                    gameVersionToolStripMenuItem.Image = SBGameGTA3.Image;
                    break;
                case (int)GameTypeEnum.GTA3HD:
                    SBGames.Image = SBGameGTA3.Image;
                    gameVersionToolStripMenuItem.Image = SBGameGTA3.Image;
                    break;
                case (int)GameTypeEnum.GTAVC:
                    SBGames.Image = SBGameVice.Image;
                    gameVersionToolStripMenuItem.Image = SBGameVice.Image;
                    break;
                case (int)GameTypeEnum.SA:
                    SBGames.Image = SBGameSA.Image;
                    gameVersionToolStripMenuItem.Image = SBGameSA.Image;
                    break;
            }
            SBCount.Text = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures.Length + " " + language.getValue("0024");
        }

        /// <summary>
        /// Fills the property panel and the renderer's info text from the selected texture of the
        /// selected tab. The panel is disabled and cleared when no tab is selected or the archive
        /// has no textures. updatingProperties is true only while the controls are being filled
        /// here.
        /// </summary>
        private void updateProperties()
        {
            if (archivesTabControl.SelectedIndex != -1 && this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures != null && txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures.Length != 0)
            {
                this.updatingProperties = true;
                this.propertiesGB.Enabled = true;
                // An index left over from a larger archive is reset to 0. For example,
                // selectedTexture 7 in an archive of 5 textures becomes 0.
                if (this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures.Length <= this.selectedTexture)
                {
                    this.selectedTexture = 0;
                }
                // The alpha view is rebuilt only in Alpha display mode and only for textures that
                // use alpha. Otherwise alphaTexture keeps whatever it held before.
                if (displayMode == renderMode.Alpha && this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].UsingAlpha == true)
                {
                    this.generateAlpha();
                }
                this.textureNameTextBox.Text = this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].TextureName;
                this.alphaNameTextBox.Text = this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].AlphaName;
                this.wrapDropListU.SelectedIndex = this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].TextureWrapU;
                this.wrapDropListV.SelectedIndex = this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].TextureWrapV;

                SBCount.Text = this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures.Length + " " + language.getValue("0024");
                this.renderer.InfoMessage = "Alpha used: " + this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].AlphaUsed +
                    "\r\nCompression: " + this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].DXTCNumber +
                    "\r\nPlatform ID: " + this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].PlatformID +
                    "\r\nRaster Format: " + this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].RasterFormat +
                    "\r\nFilter Flags: " + this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].FilterFlags +
                    "\r\nData size: " + this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].DataSize3 +
                    "\r\nBytes Per Pixel: " + this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].BytesPerPixel;
                // width holds the highest mipmap level index. For example, MipMaps 6 gives width
                // 5, a slider range of 0 to 5 and a label ending "0/5". A single level disables
                // the slider and shows "0/0".
                this.width = this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].MipMaps - 1;
                if (this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].MipMaps == 1)
                {
                    this.mipMapSlider.Enabled = false;
                    this.mipmapLabel.Text = language.getValue("0254") + " 0/" + this.width;
                }
                else
                {
                    // A mipmap count of 0 is stored back as 1 so the slider maximum below is never
                    // negative; the highest level shown is then 0, not the -1 worked out above.
                    if (this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].MipMaps == 0)
                    {
                        this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].MipMaps = 1;
                        this.width = 0;
                    }
                    this.mipMapSlider.Enabled = true;
                    this.mipMapSlider.Maximum = this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].MipMaps - 1;
                    this.mipMapSlider.Value = 0;
                    this.mipmapLabel.Text = language.getValue("0254") + " 0/" + this.width;
                }
                // The alpha name controls are enabled only when the texture uses alpha. The
                // checkbox itself stays enabled so that alpha can be switched on.
                this.alphaUsedCheckbox.Enabled = true;
                if (this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].UsingAlpha == true)
                {
                    this.alphaNameTextBox.Enabled = true;
                    this.alphaNameCountLabel.Enabled = true;
                    this.alphaNameLabel.Enabled = true;
                    this.alphaUsedCheckbox.Checked = true;
                }
                else
                {
                    this.alphaNameTextBox.Enabled = false;
                    this.alphaNameCountLabel.Enabled = false;
                    this.alphaNameLabel.Enabled = false;
                    this.alphaUsedCheckbox.Checked = false;
                }
                this.updatingProperties = false;
                // Focus goes back to the archive's list view after its properties are shown.
                this.txdArchives[this.archivesTabControl.SelectedIndex].ListViewControl.Focus();
            }
            else
            {
                this.propertiesGB.Enabled = false;
                this.textureNameTextBox.Text = "";
                this.alphaNameTextBox.Text = "";
                this.renderer.InfoMessage = "";
            }
        }

        /// <summary>
        /// Shows the length of each name against the 32-character maximum. This only displays the
        /// counts and does not shorten the text.
        /// </summary>
        private void countNameLengths()
        {
            this.textureNameCountLabel.Text = this.textureNameTextBox.Text.Length + "/32";
            this.alphaNameCountLabel.Text = this.alphaNameTextBox.Text.Length + "/32";
        }

        /// <summary>
        /// Deletes every file directly inside the temp folder under the start-up path; subfolders
        /// and their contents are left alone. DirectoryInfo.GetFiles throws
        /// DirectoryNotFoundException if the folder does not exist.
        /// </summary>
        private void deleteTemps()
        {
            DirectoryInfo tempClear = new DirectoryInfo(Application.StartupPath + "\\temp\\");
            foreach (FileInfo fileMine in tempClear.GetFiles("*.*"))
            {
                fileMine.Delete();
            }
        }

        /// <summary>
        /// Creates an empty archive at a path chosen in the save dialog, using the game format
        /// picked in FormatWindow. A Version of -1 means the format window was cancelled. The new
        /// file is saved and disposed, then opened again through openFileCheck so that it gets a
        /// tab like any other file. openFileCheck accepts it only if the chosen name ends in .txd.
        /// </summary>
        private void createNewArchive()
        {
            this.saveFileDialog1.Title = language.getValue("0051");
            this.saveFileDialog1.FileName = "";
            this.saveFileDialog1.Filter = "Texture Archive|*.txd";
            this.saveFileDialog1.InitialDirectory = settings.getValue("lastNewPath");
            DialogResult newResults = this.saveFileDialog1.ShowDialog();
            if (newResults != DialogResult.Cancel)
            {
                settings.setValue("lastNewPath", commonTools.getDirectoryFromPath(saveFileDialog1.FileNames[0]));
                FormatWindow newWindow = new FormatWindow(this);
                newWindow.ShowDialog();
                if (newWindow.Version != -1)
                {
                    TXD.TXDArchive newArchive = new TXD.TXDArchive(saveFileDialog1.FileName, 0, 0);
                    // FormatWindow values 0, 1 and 2 map to GTA3, Vice City and San Andreas. Any
                    // other value keeps the game type set by the TXDArchive constructor.
                    switch (newWindow.Version)
                    {
                        case 0: // GTA 3
                            newArchive.GameType = (int)GameTypeEnum.GTA3;
                            break;
                        case 1: // Vice
                            newArchive.GameType = (int)GameTypeEnum.GTAVC;
                            break;
                        case 2: // SA
                            newArchive.GameType = (int)GameTypeEnum.SA;
                            break;
                    }
                    newArchive.saveFile();
                    newArchive.Dispose();
                    this.openFileCheck(saveFileDialog1.FileName);
                    SBMain.Text = language.getValue("0052");
                }
                else
                    SBMain.Text = language.getValue("0053");
                newWindow.Dispose();
            }
            else
                SBMain.Text = language.getValue("0053");
        }

        /// <summary>
        /// Writes the selected archive to its current path and clears its unsaved-changes flag.
        /// </summary>
        private void saveArchive()
        {
            if (!this.ArchivesOpen())
                return;
            txdArchives[archivesTabControl.SelectedIndex].TextureArchive.saveFile();
            txdArchives[archivesTabControl.SelectedIndex].ChangesMade = false;
            SBMain.Text = language.getValue("0222");
        }

        /// <summary>
        /// Saves every open archive in array order and clears each one's ChangesMade, whether it
        /// had changes or not. After the loop, lol equals the number of archives, and that number
        /// is shown in the status text.
        /// </summary>
        private void saveAll()
        {
            if (!this.ArchivesOpen())
                return;
            int lol = 0;
            for (lol = 0; lol < txdArchives.Length; lol++)
            {
                txdArchives[lol].TextureArchive.saveFile();
                txdArchives[lol].ChangesMade = false;
            }
            SBMain.Text = lol + " " + language.getValue("0223");
        }

        /// <summary>
        /// Points the selected archive at a new path before saving, so saveFile writes to that
        /// path. The tab's tooltip and title are updated, and the path goes to the recent list.
        /// Because ArchiveFile now holds the new path, isOpen will match that path from here on.
        /// Cancelling changes nothing.
        /// </summary>
        private void saveAs()
        {
            if (!this.ArchivesOpen())
                return;
            this.saveFileDialog1.FileName = "";
            this.saveFileDialog1.Filter = "TXD Archives|*.txd";
            this.saveFileDialog1.Title = language.getValue("0224");
            DialogResult saveResult = this.saveFileDialog1.ShowDialog();
            if (saveResult != DialogResult.Cancel)
            {
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.ArchiveFile = saveFileDialog1.FileName;
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.saveFile();
                txdArchives[archivesTabControl.SelectedIndex].Tab.ToolTip = saveFileDialog1.FileName;
                txdArchives[archivesTabControl.SelectedIndex].Tab.Title = commonTools.getFileNameFromPath(saveFileDialog1.FileName);
                this.addRecent(saveFileDialog1.FileName);
                txdArchives[archivesTabControl.SelectedIndex].ChangesMade = false;
                SBMain.Text = language.getValue("0222");
            }
            else
                SBMain.Text = language.getValue("0196");
        }

        /// <summary>
        /// Asks whether to save archives that have unsaved changes. When more than one has changes,
        /// a SaveWindow lists them with every box checked. When exactly one has changes, a Yes/No
        /// box names it. ChangesMade is not cleared here, even for the archives that are saved.
        /// </summary>
        private void checkChanges()
        {
            if (txdArchives == null || txdArchives.Length == 0)
                return;
            int changesMade = 0;
            int whichPageToEdit = 0;
            for (int a = 0; a < txdArchives.Length; a++)
            {
                if (txdArchives[a].ChangesMade == true)
                    changesMade++;
            }
            if (changesMade > 0)
            {
                if (changesMade > 1)
                {
                    SaveWindow saveNow = new SaveWindow(this);
                    for (int a = 0; a < txdArchives.Length; a++)
                    {
                        if (txdArchives[a].ChangesMade == true)
                            saveNow.FilesList.Items.Add(txdArchives[a].TextureArchive.ArchiveFile, true);
                    }
                    saveNow.ShowDialog();
                    if (!saveNow.SaveNone)
                    {
                        // Checked entries are matched back to archives by exact, case-sensitive
                        // comparison of paths. Each match is saved.
                        for (int a = 0; a < saveNow.FilesList.CheckedItems.Count; a++)
                        {
                            for (int b = 0; b < txdArchives.Length; b++)
                            {
                                if (txdArchives[b].TextureArchive.ArchiveFile == saveNow.FilesList.CheckedItems[a].ToString())
                                    txdArchives[b].TextureArchive.saveFile();
                            }
                        }
                    }
                    saveNow.Dispose();
                }
                else
                {
                    // With exactly one changed archive, this loop finds its index so the prompt
                    // can name it.
                    for (int a = 0; a < txdArchives.Length; a++)
                    {
                        if (txdArchives[a].ChangesMade == true)
                        {
                            whichPageToEdit = a;
                            break;
                        }
                    }
                    DialogResult saveResult = MessageBox.Show(language.getValue("0210") + "\r\n" + txdArchives[whichPageToEdit].TextureArchive.ArchiveFile, language.getValue("0217"), MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (saveResult == DialogResult.Yes)
                    {
                        txdArchives[whichPageToEdit].TextureArchive.saveFile();
                    }
                }
            }
        }

        /// <summary>
        /// Changes the game type of the selected archive and marks it as changed. Values 0, 1 and 2
        /// select GTA3, Vice City and San Andreas and update the game icons. Any other value leaves
        /// the game type and icons as they were, but still marks the archive as changed and sets
        /// the status text.
        /// </summary>
        private void setGameType(int version)
        {
            if (!this.ArchivesOpen())
                return;
            switch (version)
            {
                case 0:
                    txdArchives[archivesTabControl.SelectedIndex].TextureArchive.GameType = (int)GameTypeEnum.GTA3;
                    txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
                    SBGames.Image = SBGameGTA3.Image;
                    gameVersionToolStripMenuItem.Image = SBGameGTA3.Image;
                    break;
                case 1:
                    txdArchives[archivesTabControl.SelectedIndex].TextureArchive.GameType = (int)GameTypeEnum.GTAVC;
                    txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
                    SBGames.Image = SBGameVice.Image;
                    gameVersionToolStripMenuItem.Image = SBGameVice.Image;
                    break;
                case 2:
                    txdArchives[archivesTabControl.SelectedIndex].TextureArchive.GameType = (int)GameTypeEnum.SA;
                    txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
                    SBGames.Image = SBGameSA.Image;
                    gameVersionToolStripMenuItem.Image = SBGameSA.Image;
                    break;
            }
            txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
            SBMain.Text = language.getValue("0145");
        }

        /// <summary>
        /// Builds alphaTexture as a greyscale view of the selected texture's alpha channel. The
        /// texture is copied at level 0 into a new A8R8G8B8 texture of the same size and mip count.
        /// Each pixel is replaced by an opaque grey whose red, green and blue all equal the source
        /// alpha; for example, 0x80FF0000 becomes 0xFF808080. The lower mip levels are then rebuilt
        /// from level 0.
        /// </summary>
        private void generateAlpha()
        {
            if (!this.ArchivesOpen())
                return;
            if (!this.filesSelected())
                return;
            // The previous alpha texture is disposed before its field is replaced, so only one is
            // held at a time.
            if (alphaTexture != null)
            {
                alphaTexture.Dispose();
            }
            alphaTexture = new Microsoft.DirectX.Direct3D.Texture(this.renderer.Device, this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].Width, this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].Height, this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].MipMaps, Microsoft.DirectX.Direct3D.Usage.None, Microsoft.DirectX.Direct3D.Format.A8R8G8B8, Microsoft.DirectX.Direct3D.Pool.Managed);
            Microsoft.DirectX.Direct3D.SurfaceLoader.FromSurface(alphaTexture.GetSurfaceLevel(0), this.txdArchives[this.archivesTabControl.SelectedIndex].TextureArchive.Textures[this.selectedTexture].TextureImage.GetSurfaceLevel(0), Microsoft.DirectX.Direct3D.Filter.None, 0);
            // The lock is made with dimensions {Width, Height}, so the first array index runs over
            // the width. The inner loop variable alphaY covers the width and is used as the first
            // index to match this, even though the names are swapped.
            this.alphaImageData = (int[,])alphaTexture.LockRectangle(typeof(int), 0, Microsoft.DirectX.Direct3D.LockFlags.None, new int[2] { txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].Width, txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].Height });
            for (alphaX = 0; alphaX < txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].Height; alphaX++)
            {
                for (alphaY = 0; alphaY < txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].Width; alphaY++)
                {
                    alphaSourceColor = Color.FromArgb(this.alphaImageData[alphaY, alphaX]);
                    alphaAlphaColor = Color.FromArgb(255, alphaSourceColor.A, alphaSourceColor.A, alphaSourceColor.A);
                    this.alphaImageData[alphaY, alphaX] = alphaAlphaColor.ToArgb();
                }
            }
            // The rectangle has to be unlocked before mip sublevels can be generated and filtered.
            alphaTexture.UnlockRectangle(0);
            alphaTexture.GenerateMipSubLevels();
            Microsoft.DirectX.Direct3D.TextureLoader.FilterTexture(alphaTexture, 0, Microsoft.DirectX.Direct3D.Filter.Linear);
        }

        /// <summary>
        /// Returns whether any archive is open. When none is, it also puts a message in the status
        /// bar, so callers can simply return.
        /// </summary>
        private bool ArchivesOpen()
        {
            if (txdArchives == null || txdArchives.Length == 0)
            {
                SBMain.Text = language.getValue("0072");
                return false;
            }
            return true;
        }

        /// <summary>
        /// Maps a file name's extension to a Direct3D image format, ignoring case and surrounding
        /// spaces. For example, "Tex.PNG " gives Png. An unknown extension falls back to Bmp.
        /// </summary>
        private Microsoft.DirectX.Direct3D.ImageFileFormat getFormatFromString(string sourceString)
        {
            sourceString = sourceString.ToLower().Trim();
            if (sourceString.EndsWith(".bmp"))
                return Microsoft.DirectX.Direct3D.ImageFileFormat.Bmp;
            else if (sourceString.EndsWith(".dds"))
                return Microsoft.DirectX.Direct3D.ImageFileFormat.Dds;
            else if (sourceString.EndsWith(".jpg"))
                return Microsoft.DirectX.Direct3D.ImageFileFormat.Jpg;
            else if (sourceString.EndsWith(".png"))
                return Microsoft.DirectX.Direct3D.ImageFileFormat.Png;
            else if (sourceString.EndsWith(".tga"))
                return Microsoft.DirectX.Direct3D.ImageFileFormat.Tga;
            else
                return Microsoft.DirectX.Direct3D.ImageFileFormat.Bmp;
        }

        /// <summary>
        /// Closes the archive at index after offering to save the selected archive if it has
        /// unsaved changes. The array is rebuilt without that archive and the tabs are recreated
        /// from it, so tab i still matches txdArchives[i]. Nothing happens when no tabs exist.
        /// </summary>
        private void closeArchive(int index)
        {
            if (this.archivesTabControl.TabPages.Count <= 0)
                return;
            if (txdArchives[archivesTabControl.SelectedIndex].ChangesMade)
            {
                DialogResult saveResults = MessageBox.Show(language.getValue("0210") + "\r\n" + txdArchives[archivesTabControl.SelectedIndex].TextureArchive.ArchiveFile, language.getValue("0217"), MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if (saveResults == DialogResult.Yes)
                {
                    txdArchives[archivesTabControl.SelectedIndex].TextureArchive.saveFile();
                }
            }
            // The closed archive is kept here until the tabs are rebuilt without it, then disposed
            // with its tab and list view, as closeTheSop does.
            Archive closed = txdArchives[index];
            txdArchives = this.removeArchiveFromArray(txdArchives, index);
            this.populateTabs();
            closed.Dispose();
            SBMain.Text = language.getValue("0055");
        }

        /// <summary>
        /// Clears the tab control and adds each archive's tab again in array order. This restores
        /// the rule that tab i matches txdArchives[i] after the array has been changed.
        /// </summary>
        private void populateTabs()
        {
            this.archivesTabControl.TabPages.Clear();
            for (int x = 0; x < this.txdArchives.Length; x++)
            {
                archivesTabControl.TabPages.Add(txdArchives[x].Tab);
            }
        }

        /// <summary>
        /// Returns early unless an archive is open and its list already has a selection. It then
        /// selects every row so that extractBoth works on all of the archive's textures.
        /// </summary>
        private void extractAll()
        {
            if (!this.ArchivesOpen())
                return;
            if (!this.filesSelected())
                return;

            for (int sve = 0; sve < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count; sve++)
            {
                txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[sve].Selected = true;
            }
            this.extractBoth();
        }

        /// <summary>
        /// Removes the selected textures from the selected archive, after a confirmation box if
        /// confirm-delete is checked. deleteState is 1 only when deletion should go ahead. The list
        /// indices are collected before anything changes, because removing the textures and
        /// repopulating the list resets the selection.
        /// </summary>
        public void deleteTextures()
        {
            if (!this.ArchivesOpen())
                return;
            if (!this.filesSelected())
                return;
            int deleteState = 0;
            if (confirmFileDeleteToolStripMenuItem.Checked == true)
            {
                DialogResult deleteResult = MessageBox.Show(language.getValue("0092"), language.getValue("0091"), MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if (deleteResult == DialogResult.Yes)
                {
                    deleteState = 1;
                }
            }
            else
                deleteState = 1;
            if (deleteState == 1)
            {
                int[] deadListViewItems = new int[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count];
                for (int i = 0; i < deadListViewItems.Length; i++)
                {
                    deadListViewItems[i] = txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index;
                }
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.killArrayItems(deadListViewItems);
                // TextureCount is reduced by the number removed. For example, 3 deleted from 10
                // leaves 7.
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.TextureCount -= (short)deadListViewItems.Length;
                SBMain.Text = deadListViewItems.Length + " " + language.getValue("0193");
                txdArchives[archivesTabControl.SelectedIndex].populateList();
                // The list is rebuilt and the first texture selected, because the old index may
                // now point past the end.
                selectedTexture = 0;
                txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
                updateProperties();
                updateArchiveProperties();
            }
            else
                SBMain.Text = language.getValue("0094");
        }

        /// <summary>
        /// Runs the quick texture extraction, then the quick alpha extraction, for the current
        /// selection.
        /// </summary>
        public void quickExtractBoth()
        {
            this.quickExtractTextures();
            this.quickExtractAlphas();
        }

        /// <summary>
        /// Returns true only when a tab is selected and its list has at least one selected row. A
        /// missing tab returns false with no message; an empty selection also sets the status text.
        /// </summary>
        private bool filesSelected()
        {
            if (this.archivesTabControl.SelectedIndex == -1)
                return false;
            if (txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count == 0)
            {
                SBMain.Text = language.getValue("0118");
                return false;
            }
            else
                return true;
        }

        /// <summary>
        /// Stores the path of a chosen executable under the imageEditor setting. Multiselect is
        /// switched off for this dialog, and openFile switches it back on.
        /// </summary>
        private void setImageEditor()
        {
            openFileDialog1.Filter = "Program files|*.exe";
            openFileDialog1.Title = language.getValue("0195");
            openFileDialog1.FileName = "";
            openFileDialog1.Multiselect = false;
            DialogResult openResult = openFileDialog1.ShowDialog();
            if (openResult != DialogResult.Cancel)
            {
                settings.setValue("imageEditor", openFileDialog1.FileName);
                SBMain.Text = language.getValue("0197");
            }
            else
                SBMain.Text = language.getValue("0196");
        }

        /// <summary>
        /// Replaces each selected texture in turn, showing the ReplaceWindow once per texture.
        /// Cancelling skips only that texture and the loop moves on to the next. The indices are
        /// copied first because the loop changes the list selection.
        /// </summary>
        private void replaceTextures()
        {
            if (!this.ArchivesOpen())
                return;
            if (!this.filesSelected())
                return;
            int[] selectedItems = new int[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count];
            for (int sve = 0; sve < selectedItems.Length; sve++)
            {
                selectedItems[sve] = txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[sve].Index;
            }
            ReplaceWindow replaceWindow = new ReplaceWindow(this);
            for (int sve = 0; sve < selectedItems.Length; sve++)
            {
                replaceWindow.ShowDialog();
                if (!replaceWindow.Cancel)
                {
                    AddingTexture newTexture;
                    if (replaceWindow.UseOriginalAlpha)
                    {
                        // generateAlpha works on the selected texture, so this one is selected and made
                        // selectedTexture first (selecting an item already selected raises no event).
                        txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[selectedItems[sve]].Selected = true;
                        selectedTexture = selectedItems[sve];
                        generateAlpha();
                        // The original alpha is saved as temp.bmp in the current working directory
                        // and passed as the alpha file of the replacement. The file is deleted
                        // once every texture has been handled.
                        Microsoft.DirectX.Direct3D.TextureLoader.Save("temp.bmp", Microsoft.DirectX.Direct3D.ImageFileFormat.Bmp, alphaTexture);
                        newTexture = new TXD.AddingTexture("", replaceWindow.TextureFile, "", "temp.bmp", replaceWindow.Compression, replaceWindow.AlphaUsed);
                    }
                    else
                    {
                        newTexture = new TXD.AddingTexture("", replaceWindow.TextureFile, "", replaceWindow.AlphaFile, replaceWindow.Compression, replaceWindow.AlphaUsed);
                    }
                    txdArchives[archivesTabControl.SelectedIndex].TextureArchive.replaceTexture(newTexture, selectedItems[sve]);
                    this.txdArchives[this.archivesTabControl.SelectedIndex].ChangesMade = true;
                }
            }
            if (File.Exists("temp.bmp"))
                File.Delete("temp.bmp");
            replaceWindow.Dispose();
        }

        /// <summary>
        /// Converts a list of archives to the format chosen in ConverterWindow without opening them
        /// as tabs. Each file is loaded, given the new game type and saved. Unless save-in-place is
        /// chosen, it is saved under the same file name in the output folder. The progress bar
        /// replaces the main status text while this runs. Its value goes from 0 to one less than
        /// the number of files.
        /// </summary>
        private void convertArchives()
        {
            ConverterWindow converterWindow = new ConverterWindow(this);
            converterWindow.ShowDialog();
            if (!converterWindow.Cancelled)
            {
                string[] filesToConvert = converterWindow.getFiles();
                SBMain.Visible = false;
                SBProgress.Visible = true;
                SBProgress.Maximum = filesToConvert.Length;
                TXD.TXDArchive tempArchive;
                for (int xu = 0; xu < filesToConvert.Length; xu++)
                {
                    SBProgress.Value = xu;
                    tempArchive = new TXD.TXDArchive(filesToConvert[xu]);
                    tempArchive.loadFile(this.renderer.Device, 0);
                    // Format values 0, 1 and 2 select GTA3, Vice City and San Andreas. Any other
                    // value saves the file with the game type it was loaded with.
                    switch (converterWindow.ArchiveFormat)
                    {
                        case 0: // GTA3
                            tempArchive.GameType = (int)GameTypeEnum.GTA3;
                            break;
                        case 1: // GTAVC
                            tempArchive.GameType = (int)GameTypeEnum.GTAVC;
                            break;
                        case 2: // GTASA
                            tempArchive.GameType = (int)GameTypeEnum.SA;
                            break;
                    }
                    if (!converterWindow.SaveSameOption)
                    {
                        tempArchive.ArchiveFile = converterWindow.outFolder + "\\" + this.commonTools.getLastSection(tempArchive.ArchiveFile, '\\');
                    }
                    tempArchive.saveFile();
                    tempArchive.Dispose();
                }
                SBProgress.Visible = false;
                SBMain.Visible = true;
                SBMain.Text = language.getValue("0269");
            }
            else
                SBMain.Text = language.getValue("0267");
            converterWindow.Dispose();
        }

        /// <summary>
        /// Closes every open archive, first saving those with changes when save is true. Each
        /// archive's TextureArchive is disposed first, then the Archive itself. An
        /// AccessViolationException during disposal is caught, so the loop goes on to the remaining
        /// archives. Afterwards the array is null and all tabs are removed, so the other methods
        /// see nothing open.
        /// </summary>
        public void closeTheSop(bool save)
        {
            if (txdArchives != null)
            {
                for (int i = 0; i < txdArchives.Length; i++)
                {
                    if (txdArchives[i].ChangesMade == true)
                    {
                        if (save)
                            txdArchives[i].TextureArchive.saveFile();
                    }
                    try
                    {
                        txdArchives[i].TextureArchive.Dispose();
                        txdArchives[i].Dispose();
                    }
                    catch (AccessViolationException)
                    { }
                }
            }
            txdArchives = null;
            selectedTexture = 0;
            archivesTabControl.TabPages.Clear();
            SBMain.Text = language.getValue("0232");
        }

        /// <summary>
        /// Compresses every texture in the selected archive after a Yes/No confirmation, then
        /// refreshes its list and marks it as changed. Answering No leaves the archive untouched
        /// and sets the status text.
        /// </summary>
        private void compressAll()
        {
            if (!this.ArchivesOpen())
                return;
            DialogResult compress = MessageBox.Show(language.getValue("0284"), "G-TXD", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            if (compress == DialogResult.No)
            {
                SBMain.Text = language.getValue("0285");
                return;
            }
            txdArchives[archivesTabControl.SelectedIndex].TextureArchive.compressAll();
            txdArchives[archivesTabControl.SelectedIndex].populateList();
            txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
            SBMain.Text = language.getValue("0286");
        }
        #endregion
    }
}
