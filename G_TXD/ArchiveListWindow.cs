/*
 * Runs the archive-list dialogs. The constructor builds the controls and labels them with strings
 * from parentForm.language. Adding, removing or selecting files calls updateControls, which
 * enables Go only when files are listed and the overridable outputReady agrees. Go and cancel set
 * cancelled and close, and the caller then reads Cancelled, ArchiveFormat and the listed files.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using G_TXD.Properties;

namespace G_TXD
{
    /// <summary>
    /// What ConverterWindow and MergeWindow share: a list of archive files to work on, the game
    /// version to write (ArchiveFormat 0, 1 or 2, in the order of FormatWindow), and the go and
    /// cancel buttons. Cancelled stays true unless the go button closes the window. Each window
    /// adds its own output row under the game version.
    /// </summary>
    public class ArchiveListWindow : Form
    {
        protected IContainer components;
        private Label filesLabel;
        private ListBox filesListBox;
        private Button addButton;
        private Button removeButton;
        private Label formatLabel;
        private Panel formatPanel;
        private RadioButton rbVersion0;
        private RadioButton rbVersion1;
        private RadioButton rbVersion2;
        protected Button goButton;
        private Button cancelButton;
        protected frmMain parentForm;
        protected CommonTools.CommonTools commonTools = new CommonTools.CommonTools();
        private bool cancelled = true;

        /// <summary>
        /// The keys are looked up in parentForm.language, so each subclass passes its own title,
        /// list caption, go text and go image; InitializeComponent runs first so the controls exist
        /// before their text is set.
        /// </summary>
        public ArchiveListWindow(frmMain parentForm, string titleKey, string filesKey, string goKey, Image goImage)
        {
            this.InitializeComponent();
            this.parentForm = parentForm;
            this.Text = " G-TXD - " + parentForm.language.getValue(titleKey);
            this.filesLabel.Text = parentForm.language.getValue(filesKey);
            this.addButton.Text = parentForm.language.getValue("0029");
            this.removeButton.Text = parentForm.language.getValue("0151");
            this.formatLabel.Text = parentForm.language.getValue("0234");
            this.rbVersion0.Text = parentForm.language.getValue("0400");
            this.rbVersion1.Text = parentForm.language.getValue("0401");
            this.rbVersion2.Text = parentForm.language.getValue("0402");
            this.goButton.Text = parentForm.language.getValue(goKey);
            this.goButton.Image = goImage;
            this.cancelButton.Text = parentForm.language.getValue("0106");
        }

        public bool Cancelled
        {
            get { return this.cancelled; }
        }

        /// <summary>
        /// rbVersion0 starts checked and the three buttons share one panel, so exactly one is
        /// checked; when neither of the first two is, the answer is 2 without testing rbVersion2.
        /// </summary>
        public int ArchiveFormat
        {
            get
            {
                if (this.rbVersion0.Checked)
                    return 0;
                if (this.rbVersion1.Checked)
                    return 1;
                return 2;
            }
        }

        /// <summary>
        /// Every item is a path string added by addButton_Click, which is what lets CopyTo fill a
        /// string array.
        /// </summary>
        protected string[] listedFiles()
        {
            string[] files = new string[this.filesListBox.Items.Count];
            this.filesListBox.Items.CopyTo(files, 0);
            return files;
        }

        /// <summary>
        /// Go is enabled once archives are listed and the output is ready.
        /// </summary>
        protected virtual bool outputReady()
        {
            // The base window has no output row, so only the file list decides whether Go is
            // enabled.
            return true;
        }

        protected void updateControls()
        {
            // SelectedIndex is -1 when nothing is selected.
            this.removeButton.Enabled = this.filesListBox.SelectedIndex != -1;
            // The && skips outputReady while the list is empty.
            this.goButton.Enabled = this.filesListBox.Items.Count != 0 && this.outputReady();
        }

        /// <summary>
        /// One handler serves the list's selection changes and any control a subclass adds, such as
        /// the converter's save-same check box.
        /// </summary>
        protected void control_Changed(object sender, EventArgs e)
        {
            this.updateControls();
        }

        private void addButton_Click(object sender, EventArgs e)
        {
            // The dialog belongs to frmMain and is shared, so every property this window relies on
            // is set before each show.
            this.parentForm.openFileDialog1.Title = this.parentForm.language.getValue("0270");
            this.parentForm.openFileDialog1.FileName = "";
            this.parentForm.openFileDialog1.Multiselect = true;
            this.parentForm.openFileDialog1.Filter = "TXD Archive|*.txd";
            this.parentForm.openFileDialog1.InitialDirectory = this.parentForm.settings.getValue("lastOpenPath");
            if (this.parentForm.openFileDialog1.ShowDialog() != DialogResult.Cancel)
            {
                // Remembers the folder of the first chosen file, e.g. "C:\a\b.txd" gives "C:\a",
                // as the start folder for the next open.
                this.parentForm.settings.setValue("lastOpenPath", this.commonTools.getDirectoryFromPath(this.parentForm.openFileDialog1.FileNames[0]));
                foreach (string file in this.parentForm.openFileDialog1.FileNames)
                {
                    // Contains compares the strings by value, so a path chosen again is listed
                    // only once; paths that differ in letter case count as different.
                    if (!this.filesListBox.Items.Contains(file))
                        this.filesListBox.Items.Add(file);
                }
            }
            this.updateControls();
        }

        private void removeButton_Click(object sender, EventArgs e)
        {
            // Removing shifts the later items and updates SelectedIndices, so the first remaining
            // selection is taken each time, e.g. with 1 and 3 selected, item 1 goes and the former
            // 3 is then index 2.
            while (this.filesListBox.SelectedIndices.Count != 0)
            {
                this.filesListBox.Items.RemoveAt(this.filesListBox.SelectedIndices[0]);
            }
            this.updateControls();
        }

        private void goButton_Click(object sender, EventArgs e)
        {
            // Set before Close so the caller sees it once ShowDialog returns.
            this.cancelled = false;
            base.Close();
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            this.cancelled = true;
            base.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Tab indices 0 to 5 and 9 to 10 leave 6 to 8 free for a subclass's output row;
        /// ConverterWindow uses exactly those.
        /// </summary>
        private void InitializeComponent()
        {
            this.filesLabel = new Label();
            this.filesListBox = new ListBox();
            this.addButton = new Button();
            this.removeButton = new Button();
            this.formatLabel = new Label();
            this.formatPanel = new Panel();
            this.rbVersion0 = new RadioButton();
            this.rbVersion1 = new RadioButton();
            this.rbVersion2 = new RadioButton();
            this.goButton = new Button();
            this.cancelButton = new Button();
            this.formatPanel.SuspendLayout();
            base.SuspendLayout();
            this.filesLabel.AutoSize = true;
            this.filesLabel.Location = new Point(12, 9);
            this.filesLabel.Name = "filesLabel";
            this.filesListBox.FormattingEnabled = true;
            this.filesListBox.HorizontalScrollbar = true;
            this.filesListBox.Location = new Point(12, 27);
            this.filesListBox.Name = "filesListBox";
            this.filesListBox.SelectionMode = SelectionMode.MultiExtended;
            this.filesListBox.Size = new Size(400, 147);
            this.filesListBox.TabIndex = 0;
            this.filesListBox.SelectedIndexChanged += new EventHandler(this.control_Changed);
            this.addButton.Image = Resources.add_16x16;
            this.addButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.addButton.Location = new Point(418, 27);
            this.addButton.Name = "addButton";
            this.addButton.Size = new Size(100, 24);
            this.addButton.TabIndex = 1;
            this.addButton.TextAlign = ContentAlignment.MiddleRight;
            this.addButton.UseVisualStyleBackColor = true;
            this.addButton.Click += new EventHandler(this.addButton_Click);
            this.removeButton.Image = Resources.delete_16x16;
            this.removeButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.removeButton.Location = new Point(418, 57);
            this.removeButton.Name = "removeButton";
            this.removeButton.Size = new Size(100, 24);
            this.removeButton.TabIndex = 2;
            this.removeButton.TextAlign = ContentAlignment.MiddleRight;
            this.removeButton.UseVisualStyleBackColor = true;
            this.removeButton.Click += new EventHandler(this.removeButton_Click);
            this.formatLabel.AutoSize = true;
            this.formatLabel.Location = new Point(12, 184);
            this.formatLabel.Name = "formatLabel";
            this.formatPanel.Controls.Add(this.rbVersion0);
            this.formatPanel.Controls.Add(this.rbVersion1);
            this.formatPanel.Controls.Add(this.rbVersion2);
            this.formatPanel.Location = new Point(12, 202);
            this.formatPanel.Name = "formatPanel";
            this.formatPanel.Size = new Size(506, 24);
            this.rbVersion0.Checked = true;
            this.rbVersion0.Image = Resources.gta3_16;
            this.rbVersion0.Location = new Point(0, 2);
            this.rbVersion0.Name = "rbVersion0";
            this.rbVersion0.TabIndex = 3;
            this.rbVersion0.TabStop = true;
            this.rbVersion1.Image = Resources.vc_16;
            this.rbVersion1.Location = new Point(168, 2);
            this.rbVersion1.Name = "rbVersion1";
            this.rbVersion1.TabIndex = 4;
            this.rbVersion2.Image = Resources.sa_16;
            this.rbVersion2.Location = new Point(336, 2);
            this.rbVersion2.Name = "rbVersion2";
            this.rbVersion2.TabIndex = 5;
            foreach (RadioButton rb in new RadioButton[] { this.rbVersion0, this.rbVersion1, this.rbVersion2 })
            {
                rb.ImageAlign = ContentAlignment.MiddleLeft;
                rb.TextImageRelation = TextImageRelation.ImageBeforeText;
                rb.Size = new Size(160, 20);
            }
            this.cancelButton.Image = Resources.delete_16x16;
            this.cancelButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.cancelButton.Location = new Point(12, 294);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new Size(106, 24);
            this.cancelButton.TabIndex = 10;
            this.cancelButton.TextAlign = ContentAlignment.MiddleRight;
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new EventHandler(this.cancelButton_Click);
            this.goButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.goButton.Location = new Point(412, 294);
            this.goButton.Name = "goButton";
            this.goButton.Size = new Size(106, 24);
            this.goButton.TabIndex = 9;
            this.goButton.TextAlign = ContentAlignment.MiddleRight;
            this.goButton.UseVisualStyleBackColor = true;
            this.goButton.Click += new EventHandler(this.goButton_Click);
            // The windows built on this one set the scaling once their own controls are in.
            base.ClientSize = new Size(530, 330);
            base.Controls.Add(this.filesLabel);
            base.Controls.Add(this.filesListBox);
            base.Controls.Add(this.addButton);
            base.Controls.Add(this.removeButton);
            base.Controls.Add(this.formatLabel);
            base.Controls.Add(this.formatPanel);
            base.Controls.Add(this.goButton);
            base.Controls.Add(this.cancelButton);
            base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            base.ShowInTaskbar = false;
            base.StartPosition = FormStartPosition.CenterScreen;
            this.formatPanel.ResumeLayout(false);
            base.ResumeLayout(false);
            base.PerformLayout();
        }
    }
}
