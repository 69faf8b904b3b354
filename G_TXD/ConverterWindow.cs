/*
 * Adds an output row to the archive list: a save-same check box, a read-only folder box and a
 * folder button. The overridden outputReady enables Go once the check box is ticked or a folder is
 * chosen, and it greys out the folder controls while saving over the originals. The caller reads
 * SaveSameOption, outFolder and getFiles after the window closes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using G_TXD.Properties;

namespace G_TXD
{
    /// <summary>
    /// Picks archives to convert to another game version, saved over the originals
    /// (SaveSameOption) or under the same names in outFolder.
    /// </summary>
    public class ConverterWindow : ArchiveListWindow
    {
        private CheckBox saveSameCheckBox;
        private TextBox outFolderTextBox;
        private Button locateFolder;
        public string outFolder = "";

        public ConverterWindow(frmMain parentForm)
            : base(parentForm, "0246", "0404", "0406", Resources.swap_16x16)
        {
            this.InitializeComponent();
            this.saveSameCheckBox.Text = parentForm.language.getValue("0405");
            // Called here rather than in the base constructor because outputReady touches this
            // window's controls, which exist only after this InitializeComponent.
            this.updateControls();
        }

        public bool SaveSameOption
        {
            get { return this.saveSameCheckBox.Checked; }
        }

        public string[] getFiles()
        {
            return this.listedFiles();
        }

        protected override bool outputReady()
        {
            this.outFolderTextBox.Enabled = !this.saveSameCheckBox.Checked;
            this.locateFolder.Enabled = !this.saveSameCheckBox.Checked;
            // With the box unticked and no folder chosen (outFolder ""), Go stays disabled.
            return this.saveSameCheckBox.Checked || this.outFolder != "";
        }

        private void locateFolder_Click(object sender, EventArgs e)
        {
            if (this.parentForm.folderBrowserDialog1.ShowDialog() != DialogResult.Cancel)
            {
                this.outFolder = this.parentForm.folderBrowserDialog1.SelectedPath;
                this.outFolderTextBox.Text = this.outFolder;
            }
            this.updateControls();
        }

        private void InitializeComponent()
        {
            this.saveSameCheckBox = new CheckBox();
            this.outFolderTextBox = new TextBox();
            this.locateFolder = new Button();
            base.SuspendLayout();
            this.saveSameCheckBox.Size = new Size(400, 20);
            this.saveSameCheckBox.Checked = true;
            this.saveSameCheckBox.Location = new Point(12, 236);
            this.saveSameCheckBox.Name = "saveSameCheckBox";
            this.saveSameCheckBox.TabIndex = 6;
            this.saveSameCheckBox.UseVisualStyleBackColor = true;
            this.saveSameCheckBox.CheckedChanged += new EventHandler(this.control_Changed);
            this.outFolderTextBox.Location = new Point(12, 260);
            this.outFolderTextBox.Name = "outFolderTextBox";
            this.outFolderTextBox.ReadOnly = true;
            this.outFolderTextBox.Size = new Size(470, 20);
            this.outFolderTextBox.TabIndex = 7;
            this.locateFolder.Image = Resources.folder_add_16x16;
            this.locateFolder.Location = new Point(488, 258);
            this.locateFolder.Name = "locateFolder";
            this.locateFolder.Size = new Size(30, 23);
            this.locateFolder.TabIndex = 8;
            this.locateFolder.UseVisualStyleBackColor = true;
            this.locateFolder.Click += new EventHandler(this.locateFolder_Click);
            base.Controls.Add(this.saveSameCheckBox);
            base.Controls.Add(this.outFolderTextBox);
            base.Controls.Add(this.locateFolder);
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.Name = "ConverterWindow";
            base.ResumeLayout(false);
            base.PerformLayout();
        }
    }
}
