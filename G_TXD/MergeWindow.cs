/*
 * Adds an output file row to the archive list window provided by ArchiveListWindow. The base class
 * lists the input archives and asks outputReady whether a target has been chosen; listedFiles
 * gives callers the chosen inputs.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using G_TXD.Properties;

namespace G_TXD
{
    /// <summary>
    /// Picks the archives to merge and the new archive (outputFile) they are merged into.
    /// </summary>
    public class MergeWindow : ArchiveListWindow
    {
        private Label outputLabel;
        private TextBox outputTextBox;
        private Button locateOutput;
        /// <summary>
        /// Stays empty until the save dialog returns a path; outputReady and the read-only text box
        /// both follow it.
        /// </summary>
        public string outputFile = "";

        public MergeWindow(frmMain parentForm)
            : base(parentForm, "0247", "0407", "0409", Resources.duplicate_16x16)
        {
            this.InitializeComponent();
            this.outputLabel.Text = parentForm.language.getValue("0408");
            // Runs after InitializeComponent so the controls start out reflecting that no output
            // is set yet.
            this.updateControls();
        }

        public string[] archiveFiles()
        {
            return this.listedFiles();
        }

        protected override bool outputReady()
        {
            return this.outputFile != "";
        }

        private void locateOutput_Click(object sender, EventArgs e)
        {
            this.parentForm.saveFileDialog1.Title = this.outputLabel.Text;
            this.parentForm.saveFileDialog1.FileName = "";
            this.parentForm.saveFileDialog1.Filter = "Texture Archive|*.txd";
            this.parentForm.saveFileDialog1.InitialDirectory = this.parentForm.settings.getValue("lastNewPath");
            // On Cancel, the earlier output path and its saved folder are kept.
            if (this.parentForm.saveFileDialog1.ShowDialog() != DialogResult.Cancel)
            {
                this.parentForm.settings.setValue("lastNewPath", this.commonTools.getDirectoryFromPath(this.parentForm.saveFileDialog1.FileName));
                this.outputFile = this.parentForm.saveFileDialog1.FileName;
                this.outputTextBox.Text = this.outputFile;
            }
            // Runs on both paths so the controls match whatever outputFile now holds.
            this.updateControls();
        }

        private void InitializeComponent()
        {
            this.outputLabel = new Label();
            this.outputTextBox = new TextBox();
            this.locateOutput = new Button();
            base.SuspendLayout();
            this.outputLabel.AutoSize = true;
            this.outputLabel.Location = new Point(12, 238);
            this.outputLabel.Name = "outputLabel";
            this.outputTextBox.Location = new Point(12, 260);
            this.outputTextBox.Name = "outputTextBox";
            this.outputTextBox.ReadOnly = true;
            this.outputTextBox.Size = new Size(470, 20);
            this.outputTextBox.TabIndex = 7;
            this.locateOutput.Image = Resources.save_as_16x16;
            this.locateOutput.Location = new Point(488, 258);
            this.locateOutput.Name = "locateOutput";
            this.locateOutput.Size = new Size(30, 23);
            this.locateOutput.TabIndex = 8;
            this.locateOutput.UseVisualStyleBackColor = true;
            this.locateOutput.Click += new EventHandler(this.locateOutput_Click);
            base.Controls.Add(this.outputLabel);
            base.Controls.Add(this.outputTextBox);
            base.Controls.Add(this.locateOutput);
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.Name = "MergeWindow";
            base.ResumeLayout(false);
            base.PerformLayout();
        }
    }
}
