/*
 * Collects image files into texture entries, from the constructor's list, from files dropped on
 * the list, or through a file picker. Each accepted file is paired with a mask file found by
 * trying configured name endings. The result is appended to an array that the list view mirrors.
 * An edit panel shows the entry at selectedIndex through updateProperties, and its TextChanged and
 * CheckedChanged handlers write user edits back to the array and the row. The updatingProperties
 * flag is raised while code fills the panel, so the name and mip handlers do not treat loaded
 * values as edits. Labels come from the parent form's language table and defaults from its
 * settings, so the parent form must be usable before construction.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CommonTools;
using TXD;

namespace G_TXD
{
    /// <summary>
    /// Dialog that collects image files into an AddingTexture array, one list row per entry, in the
    /// same order. Row index and array index must stay in step: every handler indexes textures by
    /// list position. The caller reads Textures only when Indicator is 1.
    /// </summary>
    public class AddTextureWindow : Form
    {
        /// <summary>
        /// Path helper, used here to take the last section of a path, its folder, and its file
        /// name.
        /// </summary>
        private CommonTools.CommonTools commonTools = new CommonTools.CommonTools();

        /// <summary>
        /// Index of the entry the panel edits. checkSelection sets it when exactly one row is
        /// selected, and updateDisplay resets it to 0. With several rows selected it keeps the last
        /// single-selected index.
        /// </summary>
        private int selectedIndex = 0;
        /// <summary>
        /// Starts as an empty array rather than null, so the Length checks and duplicate loops work
        /// before any file is added. Each accepted file grows it by one.
        /// </summary>
        private TXD.AddingTexture[] textures = new TXD.AddingTexture[0];
        /// <summary>
        /// -1 until Add is pressed. Cancel or closing the window leaves it at -1.
        /// </summary>
        private int indicator = -1;
        /// <summary>
        /// true: the file picker opens in the templates folder under the program folder. false: it
        /// opens in the last folder used.
        /// </summary>
        private bool inTemplates = true;
        /// <summary>
        /// Raised while code fills the panel. The name and mip TextChanged handlers return early
        /// while it is true.
        /// </summary>
        private bool updatingProperties = false;

        /// <summary>
        /// Mask name endings, filled in the constructor before any file is processed, because
        /// processTextureFiles loops over them.
        /// </summary>
        private string[] alphaEnds;

        /// <summary>
        /// Source of language strings, settings, the row image list, the shared open dialog and the
        /// text-list expansion used on drop.
        /// </summary>
        private frmMain parentForm;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button addButton;
        private System.Windows.Forms.Button cancelButton;
        private Label listLabel;
        private RadioButton rbDXT1;
        private RadioButton rbDXT3;
        private RadioButton rb32Bit;
        private LinkLabel compHelpLabel;
        private Label compressionLabel;
        private Label textureNameLabel;
        private TextBox textureNameTB;
        private Label textureFileLabel;
        private Button locateTexture;
        private Button locateAlpha;
        private Label alphaFileLabel;
        private TextBox alphaNameTextBox;
        private Label alphaNameLabel;
        private ExtListView texturesListView;
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem addToolStripMenuItem;
        private ToolStripMenuItem removeToolStripMenuItem;
        private ColumnHeader columnHeader1;
        private ColumnHeader columnHeader2;
        private CheckBox alphaUsed;
        private ColumnHeader columnHeader3;
        private ColumnHeader columnHeader4;
        private Label optionsLabel;
        private LinkLabel mipsHelpLabel;
        private Label warningLabel;
        private TextBox mipTextBox;
        private Label mipLabel;
        private ToolStripMenuItem selectAllToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripMenuItem selectNoneToolStripMenuItem;
        private ToolStripMenuItem invertSelectionToolStripMenuItem;

        /// <summary>
        /// InitializeComponent must run first so the controls exist. alphaEnds and the mip default
        /// must be set before the files are processed, which happens last.
        /// </summary>
        public AddTextureWindow(frmMain parentForm, string[] files) {
            InitializeComponent();
            this.parentForm = parentForm;
            
            texturesListView.EmptyMessage = parentForm.language.getValue("0179");
            texturesListView.SmallImageList = parentForm.imageList1;

            listLabel.Text = parentForm.language.getValue("0171");
            compHelpLabel.Text = parentForm.language.getValue("0172");
            mipsHelpLabel.Text = parentForm.language.getValue("0183");
            compressionLabel.Text = parentForm.language.getValue("0173");
            textureNameLabel.Text = parentForm.language.getValue("0175");
            textureFileLabel.Text = parentForm.language.getValue("0174");
            alphaFileLabel.Text = parentForm.language.getValue("0176");
            alphaNameLabel.Text = parentForm.language.getValue("0177");
            cancelButton.Text = parentForm.language.getValue("0106");
            addButton.Text = parentForm.language.getValue("0178");

            warningLabel.Text = "";

            // The window title is the program prefix followed by the localized dialog name.
            this.Text = " G-TXD - " + parentForm.language.getValue("0170");

            // Column order is texture name, alpha name, alpha used, compression. Every row built
            // in this class adds sub-items in this order.
            texturesListView.Columns[0].Text = parentForm.language.getValue("0175");
            texturesListView.Columns[1].Text = parentForm.language.getValue("0177");
            texturesListView.Columns[2].Text = parentForm.language.getValue("0180");
            texturesListView.Columns[3].Text = parentForm.language.getValue("0173");

            selectAllToolStripMenuItem.Text = parentForm.language.getValue("0212");
            selectNoneToolStripMenuItem.Text = parentForm.language.getValue("0213");
            invertSelectionToolStripMenuItem.Text = parentForm.language.getValue("0214");
            addToolStripMenuItem.Text = parentForm.language.getValue("0029");
            removeToolStripMenuItem.Text = parentForm.language.getValue("0151");

            // Configured mask name endings, comma separated. Each is tried between the base name
            // and the extension.
            alphaEnds = parentForm.settings.getValue("alphaEnds").Split(',');

            // Guard keeps the mip handler from clamping the settings value or applying it to rows.
            updatingProperties = true;
            mipTextBox.Text = parentForm.settings.getValue("mipLevels");
            updatingProperties = false;
            
            // A null file list opens the dialog empty.
            if (files != null)
            {
                // Files are taken in the given order. Any that do not exist, are not one of the
                // five image types, or are already listed are skipped without a message.
                for (int i = 0; i < files.Length; i++)
                {
                    processTextureFiles(files[i]);
                }
            }
        }

        /// <summary>
        /// Controls start locked. Selecting the first row then unlocks them through the selection
        /// handler.
        /// </summary>
        private void AddTextureWindow_Load(object sender, EventArgs e)
        {
            addButton.Enabled = false;
            lockControls();

            if (texturesListView.Items.Count > 0)
            {
                texturesListView.Items[0].Selected = true;
            }
        }

        /// <summary>
        /// When selectedIndex is past the end or its entry is null, the panel is locked and Add is
        /// disabled, but the boxes keep the values last shown.
        /// </summary>
        private void updateProperties()
        {
            // Fills the edit panel from the entry at selectedIndex. updatingProperties stays true
            // meanwhile, so the name and mip handlers do not write the loaded values back.
            if (selectedIndex < textures.Length && (textures != null && textures[selectedIndex] != null))
            {
                updatingProperties = true;

                unlockControls();
                addButton.Enabled = true;

                textureNameTB.Text = textures[selectedIndex].TextureName;
                textureFileLabel.Text = textures[selectedIndex].TextureFile;

                alphaNameTextBox.Text = textures[selectedIndex].AlphaName;
                alphaFileLabel.Text = textures[selectedIndex].AlphaFile;

                if (textures[selectedIndex].AlphaUsed == true)
                {
                    alphaUsed.Checked = true;

                    // These alpha controls follow the entry's flag and override the blanket
                    // enabling done by unlockControls just above.
                    alphaNameTextBox.Enabled = true;
                    locateAlpha.Enabled = true;
                    alphaFileLabel.Enabled = true;
                    alphaNameLabel.Enabled = true;
                }
                else
                {
                    alphaUsed.Checked = false;

                    alphaNameTextBox.Enabled = false;
                    locateAlpha.Enabled = false;
                    alphaFileLabel.Enabled = false;
                    alphaNameLabel.Enabled = false;
                }

                // A code other than 0, 1 or 3 leaves whichever radio was checked before.
                switch (textures[selectedIndex].Compression)
                {
                    case 0:
                        rb32Bit.Checked = true;
                        break;
                    case 1:
                        rbDXT1.Checked = true;
                        break;
                    case 3:
                        rbDXT3.Checked = true;
                        break;
                }

                updatingProperties = false;
            }
            else
            {
                lockControls();
                addButton.Enabled = false;
            }
        }

        /// <summary>
        /// Appends one entry and one matching row for a file, or returns without change if the file
        /// is missing, has another extension, or is already listed.
        /// </summary>
        public void processTextureFiles(String file)
        {
            if (!System.IO.File.Exists(file))
                return;

            // Lower-casing makes the extension test case-insensitive, so "WALL.PNG" passes.
            String temp = file.ToLower();
            if (!temp.EndsWith(".jpg") && !temp.EndsWith(".bmp") && !temp.EndsWith(".tga") && !temp.EndsWith(".dds") && !temp.EndsWith(".png"))
                return;

            int i = 0;

            // Skips a path already listed as a texture or as a mask, ignoring case. This keeps a
            // mask that was found automatically from also being added as its own texture.
            for (i = 0; i < textures.Length; i++)
            {
                if (textures[i].TextureFile.ToLower() == file.ToLower())
                    return;

                if (textures[i].AlphaFile.ToLower() == file.ToLower())
                    return;
            }

            ListViewItem temporary = new ListViewItem();

            // The name is the part before the first dot and the extension the part after the last,
            // so "wall.old.png" gives name "wall" and extension "png".
            String lastSection = commonTools.getLastSection(file, '\\');
            String[] texNameSplit = lastSection.Split('.');
            String tpNametmp = texNameSplit[0];
            // The extension keeps its original case, and the mask is looked for with that same
            // extension. "wall.PNG" with ending "_a" looks for "wall_a.PNG".
            String commonExtension = texNameSplit[texNameSplit.Length - 1];
            // Leaves only the folder part of the path, ending in a backslash, to build mask paths
            // from.
            String otherFile = file.Replace(lastSection, ""); ;
            String temporaryAlphaName = "";
            int compression = 1;
            bool isAlpha = false;

            // Checks each configured ending in order and takes the first mask that exists. For
            // "C:\t\wall.png" and an ending "_a", it looks for "C:\t\wall_a.png".
            for (i = 0; i < alphaEnds.Length; i++)
            {
                // When no mask is found, otherFile still holds only the folder part, and that is
                // what is stored as the alpha file.
                if (System.IO.File.Exists(otherFile + tpNametmp + alphaEnds[i] + "." + commonExtension))
                {
                    otherFile = otherFile + tpNametmp + alphaEnds[i] + "." + commonExtension;
                    temporaryAlphaName = tpNametmp + alphaEnds[i];
                    isAlpha = true;
                    // A texture with a mask starts as DXT3 (3), one without as DXT1 (1).
                    compression = 3;
                    break;
                }
            }

            for (i = 0; i < textures.Length; i++)
            {
                if (file == textures[i].TextureFile)
                    return;
            }

            // Growing by one copies the whole array for each added file. The new last slot is null
            // until the next line fills it.
            textures = increaseTextureArray(textures);
            textures[textures.Length - 1] = new AddingTexture(tpNametmp, file, temporaryAlphaName, otherFile, compression, isAlpha);

            // The row is built from the entry just stored, so the row and the array hold the same
            // name, alpha, flag and compression.
            temporary = new ListViewItem(textures[textures.Length - 1].TextureName);
            temporary.SubItems.Add(textures[textures.Length - 1].AlphaName);
            temporary.SubItems.Add(textures[textures.Length - 1].AlphaUsed.ToString());
            switch (textures[textures.Length - 1].Compression)
            {
                case 0:
                    temporary.SubItems.Add("Uncompressed");
                    break;
                case 1:
                    temporary.SubItems.Add("DXT1");
                    break;
                case 3:
                    temporary.SubItems.Add("DXT3");
                    break;
            }

            // Rows with a mask show the "blue" icon, and rows without one show "orange".
            if (textures[textures.Length - 1].AlphaUsed == true)
                temporary.ImageKey = "blue";
            else
                temporary.ImageKey = "orange";

            texturesListView.Items.Add(temporary);
            // Selecting the new row does not clear earlier selections, so after a batch every
            // added row is selected.
            texturesListView.Items[texturesListView.Items.Count - 1].Selected = true;
        }

        /// <summary>
        /// Returns a copy one slot longer, with the entries in the same places and the last slot
        /// null. The caller must fill that slot at once, because the duplicate loops in
        /// processTextureFiles read every entry without a null check.
        /// </summary>
        private AddingTexture[] increaseTextureArray(AddingTexture[] originalArray) {
            AddingTexture[] newArray = new AddingTexture[originalArray.Length + 1];

            for (int i = 0; i < originalArray.Length; i++) {
                newArray[i] = originalArray[i];
            }

            return newArray;
        }

        /// <summary>
        /// Requires a non-empty array and an index inside it. Returns a copy one shorter with the
        /// other entries in their original order.
        /// </summary>
        private AddingTexture[] killArrayItem(AddingTexture[] originalArray, int index)
        {
            AddingTexture[] newAddingArray = new AddingTexture[originalArray.Length - 1];

            // router is the next write position, and it falls one behind i after the skipped
            // index. For length 3 and index 1, entry 0 goes to 0 and entry 2 goes to 1.
            int router = 0;
            for (int i = 0; i < originalArray.Length; i++)
            {
                if (i != index)
                {
                    newAddingArray[router] = originalArray[i];
                    router++;
                }
            }

            return newAddingArray;
        }

        /// <summary>
        /// Rebuilds every row from the array after a removal. Selection returns to the first row,
        /// or Add is disabled when nothing is left.
        /// </summary>
        private void updateDisplay() {
            // Rows are rebuilt instead of removing one, because every row after the removed entry
            // would otherwise keep an index one too high.
            texturesListView.Items.Clear();
            for (int i = 0; i < textures.Length; i++) {
                ListViewItem temporary = new ListViewItem(textures[i].TextureName);
                temporary.SubItems.Add(textures[i].AlphaName);
                temporary.SubItems.Add(textures[i].AlphaUsed.ToString());
                switch (textures[i].Compression) {
                    case 0:
                        temporary.SubItems.Add("Uncompressed");
                        break;
                    case 1:
                        temporary.SubItems.Add("DXT1");
                        break;
                    case 3:
                        temporary.SubItems.Add("DXT3");
                        break;
                }

                if (textures[i].AlphaUsed == true)
                    temporary.ImageKey = "blue";
                else
                    temporary.ImageKey = "orange";

                texturesListView.Items.Add(temporary);
            }

            if (textures.Length != 0)
            {
                // Reset to 0 because the old index may now be past the end of the shorter array.
                selectedIndex = 0;
                texturesListView.Items[0].Selected = true;
            }
            else
            {
                addButton.Enabled = false;
            }
        }

        /// <summary>
        /// Radio buttons raise CheckedChanged both when checked and when unchecked, so this runs
        /// twice per click. Each run writes the currently checked code to every selected row. It
        /// ignores updatingProperties, so updateProperties setting a radio also lands here. With
        /// one row selected, that writes back the value just read.
        /// </summary>
        private void checkCompression() {
            // Stays 0, the 32 bit code, when neither DXT radio is checked.
            int compression = 0;
            if (rbDXT1.Checked)
                compression = 1;
            else if (rbDXT3.Checked)
                compression = 3;

            for (int i = 0; i < texturesListView.SelectedItems.Count; i++)
            {
                // Codes are 0 for 32 bit, 1 for DXT1 and 3 for DXT3; the list columns and
                // updateProperties use the same mapping.
                textures[texturesListView.SelectedItems[i].Index].Compression = compression;
                // "DXT" + compression gives "DXT1" or "DXT3", the same labels processTextureFiles
                // and updateDisplay write.
                texturesListView.SelectedItems[i].SubItems[3].Text = compression == 0 ? "Uncompressed" : "DXT" + compression;
            }      

            // Focus goes back to the list, so keyboard selection keeps working after a radio
            // click.
            texturesListView.Focus();
        }

        /// <summary>
        /// Disables the whole edit panel. The Add button is set separately by each caller.
        /// </summary>
        private void lockControls() {
            rb32Bit.Enabled = false;
            rbDXT1.Enabled = false;
            rbDXT3.Enabled = false;
            textureNameTB.Enabled = false;
            alphaNameTextBox.Enabled = false;
            locateAlpha.Enabled = false;
            locateTexture.Enabled = false;
            textureNameLabel.Enabled = false;
            textureFileLabel.Enabled = false;
            alphaNameLabel.Enabled = false;
            alphaFileLabel.Enabled = false;
            compressionLabel.Enabled = false;
            alphaUsed.Enabled = false;
            mipTextBox.Enabled = false;
        }

        /// <summary>
        /// Enables every panel control, including the alpha ones. updateProperties may disable
        /// those again right after, depending on the entry's flag.
        /// </summary>
        private void unlockControls() {
            rb32Bit.Enabled = true;
            rbDXT1.Enabled = true;
            rbDXT3.Enabled = true;
            textureNameTB.Enabled = true;
            alphaNameTextBox.Enabled = true;
            locateAlpha.Enabled = true;
            locateTexture.Enabled = true;
            textureNameLabel.Enabled = true;
            textureFileLabel.Enabled = true;
            alphaNameLabel.Enabled = true;
            alphaFileLabel.Enabled = true;
            compressionLabel.Enabled = true;
            alphaUsed.Enabled = true;
            mipTextBox.Enabled = true;
        }

        public int Indicator {
            get { return indicator; }
        }

        /// <summary>
        /// The getter returns the field itself, so the caller and the dialog share the same array
        /// and entries. The setter does not rebuild the rows.
        /// </summary>
        public AddingTexture[] Textures {
            get { return textures;}
            set { textures = value; }
        }

        /// <summary>
        /// Read by the Add menu item to choose the picker's starting folder.
        /// </summary>
        public bool InTemplates {
            get { return inTemplates;  }
            set { inTemplates = value; }
        }

        private void cancelButton_Click(object sender, EventArgs e) {
            Close();
        }

        /// <summary>
        /// Sets the signal the caller checks before reading Textures.
        /// </summary>
        private void addButton_Click(object sender, EventArgs e) {
            // textures can be null only if a caller set it through Textures. In that case the
            // dialog closes with Indicator still -1.
            if (textures != null)
                indicator = 1;

            Close();
        }

        /// <summary>
        /// Opens a multi-select picker with a preview and passes every chosen file through
        /// processTextureFiles.
        /// </summary>
        private void addToolStripMenuItem_Click(object sender, EventArgs e) {
            CustomControls.OpenFilePreviewDialog openFilePreview = new CustomControls.OpenFilePreviewDialog();
            openFilePreview.OpenDialog.FileName = "";
            openFilePreview.OpenDialog.Multiselect = true;
            // The first filter entry is a localized description covering all five image types. The
            // rest list one type each.
            openFilePreview.OpenDialog.Filter = parentForm.language.getValue("0168") +
                "|*.bmp;*.jpg;*.png;*.tga;*.dds|Bitmap|*.bmp|JPEG Image|*.jpg|TGA Image|*.tga|PNG Image|*.png|Direct X Texture|*.dds";
            if (inTemplates == false)
                openFilePreview.OpenDialog.InitialDirectory = parentForm.settings.getValue("lastAddPath");
            else
                openFilePreview.OpenDialog.InitialDirectory = Application.StartupPath + "\\templates\\";
            // The preview dialog is disposed at the end of this handler, after its file names have
            // been read.
            DialogResult result = openFilePreview.ShowDialog();

            this.Focus();

            // Any result other than Cancel counts as a pick, and FileNames[0] is read, so a
            // non-cancel result is taken to carry at least one file.
            if (result != DialogResult.Cancel) {
                // Remembers the folder of the first chosen file for the next non-template add.
                parentForm.settings.setValue("lastAddPath", commonTools.getDirectoryFromPath(openFilePreview.OpenDialog.FileNames[0]));

                for (int i = 0; i < openFilePreview.OpenDialog.FileNames.Length; i++) {
                    processTextureFiles(openFilePreview.OpenDialog.FileNames[i]);
                }
            }

            openFilePreview.Dispose();
        }

        private void removeToolStripMenuItem_Click(object sender, EventArgs e) {
            if (texturesListView.Items.Count == 0)
                return;

            // Removes only the entry at selectedIndex, even when several rows are selected.
            textures = killArrayItem(textures, selectedIndex);
            // updateDisplay selects the first remaining row, which reloads the panel through the
            // selection handler.
            updateDisplay();
        }

        private void textureLocateButton_Click(object sender, EventArgs e) {
            if (texturesListView.Items.Count == 0)
                return;

            // The open dialog belongs to the parent form, so Title, Multiselect, FileName and
            // Filter are set on every use instead of relying on what the last user left there.
            parentForm.openFileDialog1.Title = "Add Texture";
            parentForm.openFileDialog1.Multiselect = false;
            parentForm.openFileDialog1.FileName = "";
            parentForm.openFileDialog1.Filter = parentForm.language.getValue("0168") +
                "|*.bmp;*.jpg;*.png;*.tga;*.dds|Bitmap|*.bmp|JPEG Image|*.jpg|TGA Image|*.tga|PNG Image|*.png|Direct X Texture|*.dds";
            DialogResult result = parentForm.openFileDialog1.ShowDialog();

            if (result != DialogResult.Cancel) {
                // Only the file path changes; the texture name keeps its previous value.
                textures[selectedIndex].TextureFile = parentForm.openFileDialog1.FileName;
                // Reloads the panel so the file label shows the new path. The list row has no file
                // column, so it needs no update.
                updateProperties();
            }
        }

        private void locateAlpha_Click(object sender, EventArgs e) {
            if (texturesListView.Items.Count == 0)
                return;

            parentForm.openFileDialog1.Title = "Add Alpha";
            parentForm.openFileDialog1.Multiselect = false;
            parentForm.openFileDialog1.FileName = "";
            parentForm.openFileDialog1.Filter = parentForm.language.getValue("0168") + 
                "|*.bmp;*.jpg;*.png;*.tga;*.dds|Bitmap|*.bmp|JPEG Image|*.jpg|TGA Image|*.tga|PNG Image|*.png|Direct X Texture|*.dds";
            DialogResult result = parentForm.openFileDialog1.ShowDialog();

            if (result != DialogResult.Cancel) {
                // Picking a mask file does not set AlphaUsed. The flag changes only through the
                // checkbox.
                textures[selectedIndex].AlphaFile = parentForm.openFileDialog1.FileName;

                // Fills the alpha name from the file name only when none is set, so a name the
                // user typed is kept.
                if (textures[selectedIndex].AlphaName.Trim() == "")
                    textures[selectedIndex].AlphaName = commonTools.getFileNameFromPath(parentForm.openFileDialog1.FileName);
                // The row is updated here because updateProperties refreshes only the panel, not
                // the list.
                texturesListView.Items[selectedIndex].SubItems[1].Text = textures[selectedIndex].AlphaName;

                updateProperties();
            }
        }

        /// <summary>
        /// The three radio handlers all call checkCompression, so the last radio to raise the event
        /// decides the value written.
        /// </summary>
        private void rbDXT1_CheckedChanged(object sender, EventArgs e) {
            checkCompression();
        }

        private void rbDXT3_CheckedChanged(object sender, EventArgs e) {
            checkCompression();
        }

        private void rb32Bit_CheckedChanged(object sender, EventArgs e) {
            checkCompression();
        }

        /// <summary>
        /// Raised for each row whose selection changes, so a batch selection runs checkSelection
        /// once per row.
        /// </summary>
        private void texturesListView_SelectedIndexChanged(object sender, EventArgs e)
        {
            checkSelection();
        }

        /// <summary>
        /// With exactly one row selected, its values are loaded for editing. With several, the name
        /// and file fields are locked and show a placeholder. Compression, alpha and mip controls
        /// stay live, so they apply to every selected row.
        /// </summary>
        private void checkSelection()
        {
            // An out-of-range index, for example from SelectedIndices while rows are being
            // cleared, is ignored and the panel keeps its current state.
            try
            {
                if (texturesListView.SelectedItems.Count == 1)
                {
                    textureNameLabel.Enabled = true;
                    textureNameTB.Enabled = true;
                    alphaNameLabel.Enabled = true;
                    alphaNameTextBox.Enabled = true;
                    locateAlpha.Enabled = true;
                    locateTexture.Enabled = true;

                    // This is the only place, besides updateDisplay, where the index of the row
                    // being edited changes.
                    selectedIndex = texturesListView.SelectedIndices[0];
                    updateProperties();
                }
                else
                {
                    // Guard set so the placeholder text is not written into a texture name by the
                    // TextChanged handlers.
                    updatingProperties = true;
                    // The placeholder comes from the language table, and both name boxes show the
                    // same text.
                    textureNameTB.Text = parentForm.language.getValue("0340"); ;
                    alphaNameTextBox.Text = textureNameTB.Text;
                    textureFileLabel.Text = "";
                    alphaFileLabel.Text = "";
                    textureNameLabel.Enabled = false;
                    textureNameTB.Enabled = false;
                    alphaNameLabel.Enabled = false;
                    alphaNameTextBox.Enabled = false;
                    locateAlpha.Enabled = false;
                    locateTexture.Enabled = false;
                    updatingProperties = false;
                }
            }
            catch (ArgumentOutOfRangeException) { }
        }

        /// <summary>
        /// Not guarded by updatingProperties. When updateProperties sets Checked, this handler
        /// calls checkSelection, which runs updateProperties again. The loop ends because the
        /// second pass sets Checked to the value it already holds, and that raises no event.
        /// </summary>
        private void alphaUsed_CheckedChanged(object sender, EventArgs e) {
            if (alphaUsed.Checked)
            {

                // Applies the flag to every selected row, not only the one at selectedIndex, and
                // keeps the row's text and icon in step.
                for (int i = 0; i < texturesListView.SelectedItems.Count; i++)
                {
                    textures[texturesListView.SelectedItems[i].Index].AlphaUsed = true;
                    texturesListView.Items[texturesListView.SelectedItems[i].Index].SubItems[2].Text
                            = textures[texturesListView.SelectedItems[i].Index].AlphaUsed.ToString();
                    // Image keys refer to the parent form's image list: "blue" marks a texture
                    // with alpha, "orange" one without.
                    texturesListView.Items[texturesListView.SelectedItems[i].Index].ImageKey = "blue";
                }

                // Rerunning the selection check refreshes the panel, or the multi-selection state,
                // after the flag change.
                checkSelection();
            }
            else
            {
                for (int i = 0; i < texturesListView.SelectedItems.Count; i++)
                {
                    textures[texturesListView.SelectedItems[i].Index].AlphaUsed = false;
                    texturesListView.Items[texturesListView.SelectedItems[i].Index].SubItems[2].Text
                            = textures[texturesListView.SelectedItems[i].Index].AlphaUsed.ToString();
                    texturesListView.Items[texturesListView.SelectedItems[i].Index].ImageKey = "orange";
                }

                checkSelection();
            }

            // Focus goes back to the list, as the radio handler also does.
            texturesListView.Focus();
        }

        /// <summary>
        /// The box allows one character, so only a digit gets through the parse. "0" is raised to
        /// 1, making the range 1 to 9. An empty box or a lone "-" throws FormatException, which
        /// leaves the marker value in levels and changes nothing.
        /// </summary>
        private void mipTextBox_TextChanged(object sender, EventArgs e)
        {
            if (updatingProperties == false)
            {
                // Marker meaning "nothing parsed". The level is applied to the selected rows only
                // when levels no longer holds it.
                int levels = -270383;

                try
                {
                    levels = Convert.ToInt32(this.mipTextBox.Text);
                }
                catch (FormatException) { }

                if (levels != -270383)
                {
                    if (levels < 1)
                        levels = 1;

                    // The level goes to every selected row. The list shows no mip column, so no
                    // row text changes.
                    for (int i = 0; i < texturesListView.SelectedItems.Count; i++)
                    {
                        textures[texturesListView.SelectedItems[i].Index].MipLevels = levels;
                    }

                    // Writes the clamped value back so the box shows what was stored, e.g. "0"
                    // becomes "1".
                    mipTextBox.Text = levels.ToString();
                    texturesListView.Focus();
                }
            }
        }

        /// <summary>
        /// Only file drops get an effect. Other data leaves the effect unset, so the list refuses
        /// the drop.
        /// </summary>
        public void fileDragEnter(object sender, DragEventArgs e) {
            if (e.Data.GetDataPresent(DataFormats.FileDrop, false))
                e.Effect = DragDropEffects.All;
        }

        /// <summary>
        /// A dropped .txt file is expanded into texture paths by the parent form; a null result
        /// adds nothing. Every other path goes through the same filters as picked files.
        /// </summary>
        public void fileDrop(object sender, DragEventArgs e) {
            // FileDrop data is an array of full paths, one per dropped item, in the order
            // supplied.
            String[] targets = (String[])e.Data.GetData(DataFormats.FileDrop);
            String[] newTargets;

            for (int i = 0; i < targets.Length; i++)
            {
                if (targets[i].ToLower().EndsWith(".txt"))
                {
                    newTargets = parentForm.getTBFiles(targets[i]);

                    if(newTargets != null)
                    {
                        for (int t = 0; t < newTargets.Length; t++)
                        {
                            processTextureFiles(newTargets[t]);
                        }
                    }
                }
                else
                {
                    processTextureFiles(targets[i]);
                }
            }

            // Repaints the dialog so the new rows and their icons show at once.
            this.Refresh();
        }

        private void textureNameTB_TextChanged(object sender, EventArgs e) {
            if (updatingProperties)
                return;

            // Writes only to the entry at selectedIndex. Multi-selection disables this box, so it
            // edits a single row.
            if (selectedIndex < textures.Length && (textures != null && textures[selectedIndex] != null)) {
                textures[selectedIndex].TextureName = textureNameTB.Text;
                // Updating the row's main text keeps the list's first column in step with the
                // edited name.
                texturesListView.Items[selectedIndex].Text = textureNameTB.Text;
            }
        }

        /// <summary>
        /// Works the same as the texture name handler, but for the alpha name and the list's second
        /// column.
        /// </summary>
        private void alphaNameTextBox_TextChanged(object sender, EventArgs e) {
            if (updatingProperties)
                return;

            // Edits only the entry at selectedIndex. The box is disabled while several rows are
            // selected.
            if (selectedIndex < textures.Length && (textures != null && textures[selectedIndex] != null)) {
                textures[selectedIndex].AlphaName = alphaNameTextBox.Text;
                texturesListView.Items[selectedIndex].SubItems[1].Text = alphaNameTextBox.Text;
            }
        }

        private void compHelpLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Both help links open the same help file under the program folder, through the
            // program associated with it.
            System.Diagnostics.Process.Start(Application.StartupPath + @"\help\textures.chm");
        }

        private void mipsHelpLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            System.Diagnostics.Process.Start(Application.StartupPath + @"\help\textures.chm");
        }

        /// <summary>
        /// Each Selected change raises the selection handler, so once two or more rows are selected
        /// the panel shows the multi-selection state. The menu item also answers Ctrl+A.
        /// </summary>
        private void selectAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < texturesListView.Items.Count; i++)
            {
                texturesListView.Items[i].Selected = true;
            }
        }

        private void selectNoneToolStripMenuItem_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < texturesListView.Items.Count; i++)
            {
                texturesListView.Items[i].Selected = false;
            }
        }

        /// <summary>
        /// Flips each row in turn. Each change raises the selection handler, and the final count
        /// decides the panel state.
        /// </summary>
        private void invertSelectionToolStripMenuItem_Click(object sender, EventArgs e)
        {
            for (int i = 0; i < texturesListView.Items.Count; i++)
            {
                if(texturesListView.Items[i].Selected)
                    texturesListView.Items[i].Selected = false;
                else
                    texturesListView.Items[i].Selected = true;
            }
        }

        /// <summary>
        /// components holds the context menu strip, so disposing it here also releases the menu.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Sets up the designer layout. Most texts set here are replaced by language lookups in the
        /// constructor. rbDXT1 starts checked, the mip box is limited to one character and starts
        /// at "1", and the list accepts file drops and carries the context menu.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            cancelButton = new Button();
            addButton = new Button();
            listLabel = new Label();
            rbDXT1 = new RadioButton();
            rbDXT3 = new RadioButton();
            rb32Bit = new RadioButton();
            compHelpLabel = new LinkLabel();
            compressionLabel = new Label();
            textureNameLabel = new Label();
            textureNameTB = new TextBox();
            textureFileLabel = new Label();
            locateTexture = new Button();
            locateAlpha = new Button();
            alphaFileLabel = new Label();
            alphaNameTextBox = new TextBox();
            alphaNameLabel = new Label();
            contextMenuStrip1 = new ContextMenuStrip(components);
            addToolStripMenuItem = new ToolStripMenuItem();
            removeToolStripMenuItem = new ToolStripMenuItem();
            alphaUsed = new CheckBox();
            optionsLabel = new Label();
            mipsHelpLabel = new LinkLabel();
            warningLabel = new Label();
            mipTextBox = new TextBox();
            mipLabel = new Label();
            texturesListView = new ExtListView();
            columnHeader1 = new ColumnHeader();
            columnHeader2 = new ColumnHeader();
            columnHeader3 = new ColumnHeader();
            columnHeader4 = new ColumnHeader();
            selectAllToolStripMenuItem = new ToolStripMenuItem();
            selectNoneToolStripMenuItem = new ToolStripMenuItem();
            invertSelectionToolStripMenuItem = new ToolStripMenuItem();
            toolStripSeparator1 = new ToolStripSeparator();
            contextMenuStrip1.SuspendLayout();
            SuspendLayout();
            // 
            // cancelButton
            // 
            cancelButton.Image = G_TXD.Properties.Resources.cancel_16x16;
            cancelButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            cancelButton.Location = new System.Drawing.Point(220, 410);
            cancelButton.Name = "cancelButton";
            cancelButton.Size = new System.Drawing.Size(129, 32);
            cancelButton.TabIndex = 1;
            cancelButton.Text = "Cancel";
            cancelButton.UseVisualStyleBackColor = true;
            cancelButton.Click += cancelButton_Click;
            // 
            // addButton
            // 
            addButton.Image = G_TXD.Properties.Resources.add_16x16;
            addButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            addButton.Location = new System.Drawing.Point(355, 410);
            addButton.Name = "addButton";
            addButton.Size = new System.Drawing.Size(129, 32);
            addButton.TabIndex = 0;
            addButton.Text = "Add";
            addButton.UseVisualStyleBackColor = true;
            addButton.Click += addButton_Click;
            // 
            // listLabel
            // 
            listLabel.AutoSize = true;
            listLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            listLabel.Location = new System.Drawing.Point(12, 14);
            listLabel.Name = "listLabel";
            listLabel.Size = new System.Drawing.Size(101, 13);
            listLabel.TabIndex = 3;
            listLabel.Text = "Textures To Add";
            // 
            // rbDXT1
            // 
            rbDXT1.AutoSize = true;
            rbDXT1.Checked = true;
            rbDXT1.Location = new System.Drawing.Point(16, 339);
            rbDXT1.Name = "rbDXT1";
            rbDXT1.Size = new System.Drawing.Size(53, 17);
            rbDXT1.TabIndex = 4;
            rbDXT1.TabStop = true;
            rbDXT1.Text = "DXT1";
            rbDXT1.UseVisualStyleBackColor = true;
            rbDXT1.CheckedChanged += rbDXT1_CheckedChanged;
            // 
            // rbDXT3
            // 
            rbDXT3.AutoSize = true;
            rbDXT3.Location = new System.Drawing.Point(16, 359);
            rbDXT3.Name = "rbDXT3";
            rbDXT3.Size = new System.Drawing.Size(53, 17);
            rbDXT3.TabIndex = 5;
            rbDXT3.Text = "DXT3";
            rbDXT3.UseVisualStyleBackColor = true;
            rbDXT3.CheckedChanged += rbDXT3_CheckedChanged;
            // 
            // rb32Bit
            // 
            rb32Bit.AutoSize = true;
            rb32Bit.Location = new System.Drawing.Point(16, 379);
            rb32Bit.Name = "rb32Bit";
            rb32Bit.Size = new System.Drawing.Size(52, 17);
            rb32Bit.TabIndex = 6;
            rb32Bit.Text = "32 Bit";
            rb32Bit.UseVisualStyleBackColor = true;
            rb32Bit.CheckedChanged += rb32Bit_CheckedChanged;
            // 
            // compHelpLabel
            // 
            compHelpLabel.AutoSize = true;
            compHelpLabel.Location = new System.Drawing.Point(12, 407);
            compHelpLabel.Name = "compHelpLabel";
            compHelpLabel.Size = new System.Drawing.Size(164, 13);
            compHelpLabel.TabIndex = 7;
            compHelpLabel.TabStop = true;
            compHelpLabel.Text = "What compression should I pick?";
            compHelpLabel.LinkClicked += compHelpLabel_LinkClicked;
            // 
            // compressionLabel
            // 
            compressionLabel.AutoSize = true;
            compressionLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            compressionLabel.Location = new System.Drawing.Point(13, 323);
            compressionLabel.Name = "compressionLabel";
            compressionLabel.Size = new System.Drawing.Size(78, 13);
            compressionLabel.TabIndex = 8;
            compressionLabel.Text = "Compression";
            // 
            // textureNameLabel
            // 
            textureNameLabel.AutoSize = true;
            textureNameLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            textureNameLabel.Location = new System.Drawing.Point(138, 252);
            textureNameLabel.Name = "textureNameLabel";
            textureNameLabel.Size = new System.Drawing.Size(86, 13);
            textureNameLabel.TabIndex = 9;
            textureNameLabel.Text = "Texture Name";
            // 
            // textureNameTB
            // 
            textureNameTB.Location = new System.Drawing.Point(141, 268);
            textureNameTB.Name = "textureNameTB";
            textureNameTB.Size = new System.Drawing.Size(313, 20);
            textureNameTB.TabIndex = 10;
            textureNameTB.TextChanged += textureNameTB_TextChanged;
            // 
            // textureFileLabel
            // 
            textureFileLabel.AutoSize = true;
            textureFileLabel.ForeColor = System.Drawing.Color.Black;
            textureFileLabel.Location = new System.Drawing.Point(140, 294);
            textureFileLabel.Name = "textureFileLabel";
            textureFileLabel.Size = new System.Drawing.Size(62, 13);
            textureFileLabel.TabIndex = 11;
            textureFileLabel.Text = "Texture File";
            // 
            // locateTexture
            // 
            locateTexture.Location = new System.Drawing.Point(460, 267);
            locateTexture.Name = "locateTexture";
            locateTexture.Size = new System.Drawing.Size(24, 21);
            locateTexture.TabIndex = 13;
            locateTexture.Text = "...";
            locateTexture.UseVisualStyleBackColor = true;
            locateTexture.Click += textureLocateButton_Click;
            // 
            // locateAlpha
            // 
            locateAlpha.Location = new System.Drawing.Point(460, 339);
            locateAlpha.Name = "locateAlpha";
            locateAlpha.Size = new System.Drawing.Size(24, 22);
            locateAlpha.TabIndex = 18;
            locateAlpha.Text = "...";
            locateAlpha.UseVisualStyleBackColor = true;
            locateAlpha.Click += locateAlpha_Click;
            // 
            // alphaFileLabel
            // 
            alphaFileLabel.AutoSize = true;
            alphaFileLabel.Location = new System.Drawing.Point(140, 362);
            alphaFileLabel.Name = "alphaFileLabel";
            alphaFileLabel.Size = new System.Drawing.Size(53, 13);
            alphaFileLabel.TabIndex = 16;
            alphaFileLabel.Text = "Alpha File";
            // 
            // alphaNameTextBox
            // 
            alphaNameTextBox.Location = new System.Drawing.Point(141, 339);
            alphaNameTextBox.Name = "alphaNameTextBox";
            alphaNameTextBox.Size = new System.Drawing.Size(313, 20);
            alphaNameTextBox.TabIndex = 15;
            alphaNameTextBox.TextChanged += alphaNameTextBox_TextChanged;
            // 
            // alphaNameLabel
            // 
            alphaNameLabel.AutoSize = true;
            alphaNameLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            alphaNameLabel.Location = new System.Drawing.Point(138, 323);
            alphaNameLabel.Name = "alphaNameLabel";
            alphaNameLabel.Size = new System.Drawing.Size(75, 13);
            alphaNameLabel.TabIndex = 14;
            alphaNameLabel.Text = "Alpha Name";
            // 
            // contextMenuStrip1
            // 
            contextMenuStrip1.Items.AddRange(new ToolStripItem[] {
            addToolStripMenuItem,
            removeToolStripMenuItem,
            toolStripSeparator1,
            selectAllToolStripMenuItem,
            selectNoneToolStripMenuItem,
            invertSelectionToolStripMenuItem});
            contextMenuStrip1.Name = "contextMenuStrip1";
            contextMenuStrip1.Size = new System.Drawing.Size(165, 142);
            // 
            // addToolStripMenuItem
            // 
            addToolStripMenuItem.Image = G_TXD.Properties.Resources.add_16x16;
            addToolStripMenuItem.Name = "addToolStripMenuItem";
            addToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            addToolStripMenuItem.Text = "Add";
            addToolStripMenuItem.Click += addToolStripMenuItem_Click;
            // 
            // removeToolStripMenuItem
            // 
            removeToolStripMenuItem.Image = G_TXD.Properties.Resources.delete_16x16;
            removeToolStripMenuItem.Name = "removeToolStripMenuItem";
            removeToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            removeToolStripMenuItem.Text = "Remove";
            removeToolStripMenuItem.Click += removeToolStripMenuItem_Click;
            // 
            // alphaUsed
            // 
            alphaUsed.AutoSize = true;
            alphaUsed.Location = new System.Drawing.Point(16, 271);
            alphaUsed.Name = "alphaUsed";
            alphaUsed.Size = new System.Drawing.Size(81, 17);
            alphaUsed.TabIndex = 22;
            alphaUsed.Text = "Alpha Used";
            alphaUsed.UseVisualStyleBackColor = true;
            alphaUsed.CheckedChanged += alphaUsed_CheckedChanged;
            // 
            // optionsLabel
            // 
            optionsLabel.AutoSize = true;
            optionsLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            optionsLabel.Location = new System.Drawing.Point(13, 252);
            optionsLabel.Name = "optionsLabel";
            optionsLabel.Size = new System.Drawing.Size(50, 13);
            optionsLabel.TabIndex = 24;
            optionsLabel.Text = "Options";
            // 
            // mipsHelpLabel
            // 
            mipsHelpLabel.AutoSize = true;
            mipsHelpLabel.Location = new System.Drawing.Point(13, 426);
            mipsHelpLabel.Name = "mipsHelpLabel";
            mipsHelpLabel.Size = new System.Drawing.Size(135, 13);
            mipsHelpLabel.TabIndex = 25;
            mipsHelpLabel.TabStop = true;
            mipsHelpLabel.Text = "What are Mip Map Levels?";
            mipsHelpLabel.LinkClicked += mipsHelpLabel_LinkClicked;
            // 
            // warningLabel
            // 
            warningLabel.AutoSize = true;
            warningLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            warningLabel.ForeColor = System.Drawing.Color.Red;
            warningLabel.Location = new System.Drawing.Point(144, 379);
            warningLabel.Name = "warningLabel";
            warningLabel.Size = new System.Drawing.Size(54, 13);
            warningLabel.TabIndex = 26;
            warningLabel.Text = "Warning";
            // 
            // mipTextBox
            // 
            mipTextBox.Location = new System.Drawing.Point(15, 294);
            mipTextBox.MaxLength = 1;
            mipTextBox.Name = "mipTextBox";
            mipTextBox.Size = new System.Drawing.Size(16, 20);
            mipTextBox.TabIndex = 27;
            mipTextBox.Text = "1";
            mipTextBox.TextChanged += mipTextBox_TextChanged;
            // 
            // mipLabel
            // 
            mipLabel.AutoSize = true;
            mipLabel.Location = new System.Drawing.Point(32, 298);
            mipLabel.Name = "mipLabel";
            mipLabel.Size = new System.Drawing.Size(82, 13);
            mipLabel.TabIndex = 28;
            mipLabel.Text = "Mip Map Levels";
            // 
            // texturesListView
            // 
            texturesListView.AllowDrop = true;
            texturesListView.Columns.AddRange(new ColumnHeader[] {
            columnHeader1,
            columnHeader2,
            columnHeader3,
            columnHeader4});
            texturesListView.ContextMenuStrip = contextMenuStrip1;
            texturesListView.EmptyMessage = "This Archive is empty";
            texturesListView.FullRowSelect = true;
            texturesListView.Location = new System.Drawing.Point(15, 30);
            texturesListView.Name = "texturesListView";
            texturesListView.Size = new System.Drawing.Size(469, 210);
            texturesListView.TabIndex = 20;
            texturesListView.UseCompatibleStateImageBehavior = false;
            texturesListView.View = View.Details;
            texturesListView.DragDrop += fileDrop;
            texturesListView.DragEnter += fileDragEnter;
            texturesListView.SelectedIndexChanged += texturesListView_SelectedIndexChanged;
            // 
            // columnHeader1
            // 
            columnHeader1.Text = "Texture";
            columnHeader1.Width = 130;
            // 
            // columnHeader2
            // 
            columnHeader2.Text = "Alpha";
            columnHeader2.Width = 140;
            // 
            // columnHeader3
            // 
            columnHeader3.Text = "Alpha Used";
            columnHeader3.Width = 80;
            // 
            // columnHeader4
            // 
            columnHeader4.Text = "Compression";
            columnHeader4.Width = 80;
            // 
            // selectAllToolStripMenuItem
            // 
            selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem";
            selectAllToolStripMenuItem.ShortcutKeys = ((Keys)((Keys.Control | Keys.A)));
            selectAllToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            selectAllToolStripMenuItem.Text = "Select All";
            selectAllToolStripMenuItem.Click += selectAllToolStripMenuItem_Click;
            // 
            // selectNoneToolStripMenuItem
            // 
            selectNoneToolStripMenuItem.Name = "selectNoneToolStripMenuItem";
            selectNoneToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            selectNoneToolStripMenuItem.Text = "Select None";
            selectNoneToolStripMenuItem.Click += selectNoneToolStripMenuItem_Click;
            // 
            // invertSelectionToolStripMenuItem
            // 
            invertSelectionToolStripMenuItem.Name = "invertSelectionToolStripMenuItem";
            invertSelectionToolStripMenuItem.Size = new System.Drawing.Size(164, 22);
            invertSelectionToolStripMenuItem.Text = "Invert Selection";
            invertSelectionToolStripMenuItem.Click += invertSelectionToolStripMenuItem_Click;
            // 
            // toolStripSeparator1
            // 
            toolStripSeparator1.Name = "toolStripSeparator1";
            toolStripSeparator1.Size = new System.Drawing.Size(161, 6);
            // 
            // AddTextureWindow
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(496, 452);
            Controls.Add(mipLabel);
            Controls.Add(mipTextBox);
            Controls.Add(mipsHelpLabel);
            Controls.Add(optionsLabel);
            Controls.Add(texturesListView);
            Controls.Add(warningLabel);
            Controls.Add(rb32Bit);
            Controls.Add(alphaUsed);
            Controls.Add(locateAlpha);
            Controls.Add(rbDXT1);
            Controls.Add(rbDXT3);
            Controls.Add(alphaFileLabel);
            Controls.Add(textureNameTB);
            Controls.Add(compressionLabel);
            Controls.Add(alphaNameTextBox);
            Controls.Add(locateTexture);
            Controls.Add(textureFileLabel);
            Controls.Add(alphaNameLabel);
            Controls.Add(compHelpLabel);
            Controls.Add(listLabel);
            Controls.Add(textureNameLabel);
            Controls.Add(addButton);
            Controls.Add(cancelButton);
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "AddTextureWindow";
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = " G-TXD - Add Texture";
            Load += AddTextureWindow_Load;
            contextMenuStrip1.ResumeLayout(false);
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
