/*
 * Every handler ends in updateControls, which keeps the alpha controls in step with the checkbox
 * and radio choice and keeps Replace disabled until the needed files are picked. Both browse
 * buttons go through pickImage, which borrows the main form's open dialog and settings. The caller
 * reads the result properties after the dialog closes; they are worked out from the control states
 * at that moment, not stored.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using G_TXD.Properties;

namespace G_TXD
{
    /// <summary>
    /// Picks the image that replaces one texture, its alpha (a mask file, or the texture's own
    /// alpha kept) and the compression. The caller shows the same window once per selected
    /// texture, so every showing starts as cancelled with no texture file; the alpha and
    /// compression choices stay. Compression codes are those of AddTextureWindow: 0 for 32 bit,
    /// 1 for DXT1 and 3 for DXT3.
    /// </summary>
    public class ReplaceWindow : Form
    {
        private IContainer components;
        private Label textureFileLabel;
        private TextBox textureFileTextBox;
        private Button locateTexture;
        private CheckBox alphaUsedCheckBox;
        private RadioButton rbOriginalAlpha;
        private RadioButton rbAlphaFile;
        private TextBox alphaFileTextBox;
        private Button locateAlpha;
        private Panel alphaPanel;
        private Panel compressionPanel;
        private Label compressionLabel;
        private RadioButton rb32Bit;
        private RadioButton rbDXT1;
        private RadioButton rbDXT3;
        private Button goButton;
        private Button cancelButton;
        private frmMain parentForm;
        private CommonTools.CommonTools commonTools = new CommonTools.CommonTools();
        /// <summary>
        /// Starts true, so closing through the title bar counts as cancelled; only goButton_Click
        /// sets it false.
        /// </summary>
        private bool cancel = true;

        public ReplaceWindow(frmMain parentForm)
        {
            this.InitializeComponent();
            this.parentForm = parentForm;
            this.Text = " G-TXD - " + parentForm.language.getValue("0034");
            this.textureFileLabel.Text = parentForm.language.getValue("0174");
            this.alphaUsedCheckBox.Text = parentForm.language.getValue("0180");
            this.rbOriginalAlpha.Text = parentForm.language.getValue("0403");
            this.rbAlphaFile.Text = parentForm.language.getValue("0176");
            this.compressionLabel.Text = parentForm.language.getValue("0173");
            this.goButton.Text = parentForm.language.getValue("0034");
            this.cancelButton.Text = parentForm.language.getValue("0106");
            // With no texture file yet and the alpha box unchecked, this starts with Replace and
            // every alpha control disabled.
            this.updateControls();
        }

        public bool Cancel
        {
            get { return this.cancel; }
        }

        public string TextureFile
        {
            get { return this.textureFileTextBox.Text; }
        }

        /// <summary>
        /// The mask file, or "" when no alpha is used or the original alpha is kept.
        /// </summary>
        public string AlphaFile
        {
            get
            {
                if (this.alphaUsedCheckBox.Checked && this.rbAlphaFile.Checked)
                    return this.alphaFileTextBox.Text;
                return "";
            }
        }

        public bool UseOriginalAlpha
        {
            // This and AlphaFile exclude each other: both need the box checked, and the two radio
            // buttons share a panel, so only one of them can be on.
            get { return this.alphaUsedCheckBox.Checked && this.rbOriginalAlpha.Checked; }
        }

        public bool AlphaUsed
        {
            get { return this.alphaUsedCheckBox.Checked; }
        }

        /// <summary>
        /// DXT1 gives 1 and DXT3 gives 3; 32 Bit falls through to 0. DXT1 is checked until changed.
        /// </summary>
        public int Compression
        {
            get
            {
                if (this.rbDXT1.Checked)
                    return 1;
                if (this.rbDXT3.Checked)
                    return 3;
                return 0;
            }
        }

        /// <summary>
        /// Fires on hiding too; only showing resets, so the values the caller reads after Close are
        /// still intact.
        /// </summary>
        private void ReplaceWindow_VisibleChanged(object sender, EventArgs e)
        {
            if (base.Visible)
            {
                this.cancel = true;
                this.textureFileTextBox.Text = "";
                this.updateControls();
            }
        }

        /// <summary>
        /// Replace needs a texture file and, while the mask box is active, a mask file. For
        /// example, with alpha used and Alpha File chosen but nothing picked yet, Replace stays
        /// off.
        /// </summary>
        private void updateControls()
        {
            this.rbOriginalAlpha.Enabled = this.alphaUsedCheckBox.Checked;
            this.rbAlphaFile.Enabled = this.alphaUsedCheckBox.Checked;
            this.alphaFileTextBox.Enabled = this.alphaUsedCheckBox.Checked && this.rbAlphaFile.Checked;
            this.locateAlpha.Enabled = this.alphaFileTextBox.Enabled;
            this.goButton.Enabled = this.textureFileTextBox.Text != ""
                && (!this.alphaFileTextBox.Enabled || this.alphaFileTextBox.Text != "");
        }

        /// <summary>
        /// The dialog is shared with the main form, so every setting used here is set again;
        /// openFile, for one, leaves Multiselect on. A cancel returns null and leaves lastAddPath
        /// unchanged.
        /// </summary>
        private string pickImage(string title)
        {
            this.parentForm.openFileDialog1.Title = title;
            this.parentForm.openFileDialog1.Multiselect = false;
            this.parentForm.openFileDialog1.FileName = "";
            this.parentForm.openFileDialog1.InitialDirectory = this.parentForm.settings.getValue("lastAddPath");
            this.parentForm.openFileDialog1.Filter = this.parentForm.language.getValue("0168") +
                "|*.bmp;*.jpg;*.png;*.tga;*.dds|Bitmap|*.bmp|JPEG Image|*.jpg|TGA Image|*.tga|PNG Image|*.png|Direct X Texture|*.dds";
            if (this.parentForm.openFileDialog1.ShowDialog() == DialogResult.Cancel)
                return null;
            this.parentForm.settings.setValue("lastAddPath", this.commonTools.getDirectoryFromPath(this.parentForm.openFileDialog1.FileName));
            return this.parentForm.openFileDialog1.FileName;
        }

        private void locateTexture_Click(object sender, EventArgs e)
        {
            string file = this.pickImage(this.textureFileLabel.Text);
            // A cancelled pick keeps the path already in the box.
            if (file != null)
                this.textureFileTextBox.Text = file;
            this.updateControls();
        }

        private void locateAlpha_Click(object sender, EventArgs e)
        {
            string file = this.pickImage(this.rbAlphaFile.Text);
            if (file != null)
                this.alphaFileTextBox.Text = file;
            this.updateControls();
        }

        private void alphaChoice_Changed(object sender, EventArgs e)
        {
            this.updateControls();
        }

        private void goButton_Click(object sender, EventArgs e)
        {
            // Reachable only while Replace is enabled, so a texture file is set whenever Cancel
            // reads false.
            this.cancel = false;
            base.Close();
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            this.cancel = true;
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
        /// The radio buttons are grouped by panel, so a choice in alphaPanel never clears one in
        /// compressionPanel. Both path boxes are read-only, so paths only arrive through the browse
        /// buttons.
        /// </summary>
        private void InitializeComponent()
        {
            this.textureFileLabel = new Label();
            this.textureFileTextBox = new TextBox();
            this.locateTexture = new Button();
            this.alphaUsedCheckBox = new CheckBox();
            this.rbOriginalAlpha = new RadioButton();
            this.rbAlphaFile = new RadioButton();
            this.alphaFileTextBox = new TextBox();
            this.locateAlpha = new Button();
            this.alphaPanel = new Panel();
            this.compressionPanel = new Panel();
            this.compressionLabel = new Label();
            this.rb32Bit = new RadioButton();
            this.rbDXT1 = new RadioButton();
            this.rbDXT3 = new RadioButton();
            this.goButton = new Button();
            this.cancelButton = new Button();
            base.SuspendLayout();
            this.textureFileLabel.AutoSize = true;
            this.textureFileLabel.Location = new Point(12, 9);
            this.textureFileLabel.Name = "textureFileLabel";
            this.textureFileLabel.Text = "Texture File";
            this.textureFileTextBox.Location = new Point(12, 27);
            this.textureFileTextBox.Name = "textureFileTextBox";
            this.textureFileTextBox.ReadOnly = true;
            this.textureFileTextBox.Size = new Size(290, 20);
            this.textureFileTextBox.TabIndex = 0;
            this.locateTexture.Location = new Point(308, 25);
            this.locateTexture.Name = "locateTexture";
            this.locateTexture.Size = new Size(30, 23);
            this.locateTexture.TabIndex = 1;
            this.locateTexture.Text = "...";
            this.locateTexture.UseVisualStyleBackColor = true;
            this.locateTexture.Click += new EventHandler(this.locateTexture_Click);
            this.alphaUsedCheckBox.Size = new Size(200, 20);
            this.alphaUsedCheckBox.Location = new Point(12, 58);
            this.alphaUsedCheckBox.Name = "alphaUsedCheckBox";
            this.alphaUsedCheckBox.TabIndex = 2;
            this.alphaUsedCheckBox.Text = "Alpha Used";
            this.alphaUsedCheckBox.UseVisualStyleBackColor = true;
            this.alphaUsedCheckBox.CheckedChanged += new EventHandler(this.alphaChoice_Changed);
            this.rbOriginalAlpha.Size = new Size(270, 20);
            this.rbOriginalAlpha.Checked = true;
            this.rbOriginalAlpha.Location = new Point(0, 0);
            this.rbOriginalAlpha.Name = "rbOriginalAlpha";
            this.rbOriginalAlpha.TabIndex = 3;
            this.rbOriginalAlpha.TabStop = true;
            this.rbOriginalAlpha.Text = "Use original alpha";
            this.rbOriginalAlpha.UseVisualStyleBackColor = true;
            this.rbOriginalAlpha.CheckedChanged += new EventHandler(this.alphaChoice_Changed);
            this.rbAlphaFile.Size = new Size(270, 20);
            this.rbAlphaFile.Location = new Point(0, 22);
            this.rbAlphaFile.Name = "rbAlphaFile";
            this.rbAlphaFile.TabIndex = 4;
            this.rbAlphaFile.Text = "Alpha File";
            this.rbAlphaFile.UseVisualStyleBackColor = true;
            this.rbAlphaFile.CheckedChanged += new EventHandler(this.alphaChoice_Changed);
            this.alphaFileTextBox.Location = new Point(0, 44);
            this.alphaFileTextBox.Name = "alphaFileTextBox";
            this.alphaFileTextBox.ReadOnly = true;
            this.alphaFileTextBox.Size = new Size(272, 20);
            this.alphaFileTextBox.TabIndex = 5;
            this.locateAlpha.Location = new Point(278, 42);
            this.locateAlpha.Name = "locateAlpha";
            this.locateAlpha.Size = new Size(30, 23);
            this.locateAlpha.TabIndex = 6;
            this.locateAlpha.Text = "...";
            this.locateAlpha.UseVisualStyleBackColor = true;
            this.locateAlpha.Click += new EventHandler(this.locateAlpha_Click);
            this.compressionLabel.AutoSize = true;
            this.compressionLabel.Location = new Point(12, 156);
            this.compressionLabel.Name = "compressionLabel";
            this.compressionLabel.Text = "Compression";
            this.rb32Bit.Size = new Size(76, 20);
            this.rb32Bit.Location = new Point(0, 0);
            this.rb32Bit.Name = "rb32Bit";
            this.rb32Bit.TabIndex = 7;
            this.rb32Bit.Text = "32 Bit";
            this.rb32Bit.UseVisualStyleBackColor = true;
            this.rbDXT1.Size = new Size(76, 20);
            this.rbDXT1.Checked = true;
            this.rbDXT1.Location = new Point(80, 0);
            this.rbDXT1.Name = "rbDXT1";
            this.rbDXT1.TabIndex = 8;
            this.rbDXT1.TabStop = true;
            this.rbDXT1.Text = "DXT1";
            this.rbDXT1.UseVisualStyleBackColor = true;
            this.rbDXT3.Size = new Size(76, 20);
            this.rbDXT3.Location = new Point(160, 0);
            this.rbDXT3.Name = "rbDXT3";
            this.rbDXT3.TabIndex = 9;
            this.rbDXT3.Text = "DXT3";
            this.rbDXT3.UseVisualStyleBackColor = true;
            this.alphaPanel.Location = new Point(30, 80);
            this.alphaPanel.Name = "alphaPanel";
            this.alphaPanel.Size = new Size(310, 68);
            this.alphaPanel.Controls.Add(this.rbOriginalAlpha);
            this.alphaPanel.Controls.Add(this.rbAlphaFile);
            this.alphaPanel.Controls.Add(this.alphaFileTextBox);
            this.alphaPanel.Controls.Add(this.locateAlpha);
            this.compressionPanel.Location = new Point(30, 176);
            this.compressionPanel.Name = "compressionPanel";
            this.compressionPanel.Size = new Size(240, 22);
            this.compressionPanel.Controls.Add(this.rb32Bit);
            this.compressionPanel.Controls.Add(this.rbDXT1);
            this.compressionPanel.Controls.Add(this.rbDXT3);
            this.cancelButton.Image = Resources.delete_16x16;
            this.cancelButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.cancelButton.Location = new Point(10, 210);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new Size(106, 24);
            this.cancelButton.TabIndex = 11;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.TextAlign = ContentAlignment.MiddleRight;
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new EventHandler(this.cancelButton_Click);
            this.goButton.Image = Resources.replace_16x16;
            this.goButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.goButton.Location = new Point(232, 210);
            this.goButton.Name = "goButton";
            this.goButton.Size = new Size(106, 24);
            this.goButton.TabIndex = 10;
            this.goButton.Text = "Replace";
            this.goButton.TextAlign = ContentAlignment.MiddleRight;
            this.goButton.UseVisualStyleBackColor = true;
            this.goButton.Click += new EventHandler(this.goButton_Click);
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new Size(350, 246);
            base.Controls.Add(this.textureFileLabel);
            base.Controls.Add(this.textureFileTextBox);
            base.Controls.Add(this.locateTexture);
            base.Controls.Add(this.alphaUsedCheckBox);
            base.Controls.Add(this.alphaPanel);
            base.Controls.Add(this.compressionLabel);
            base.Controls.Add(this.compressionPanel);
            base.Controls.Add(this.goButton);
            base.Controls.Add(this.cancelButton);
            base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            base.Name = "ReplaceWindow";
            base.ShowInTaskbar = false;
            base.StartPosition = FormStartPosition.CenterScreen;
            this.Text = " G-TXD - Replace";
            base.VisibleChanged += new EventHandler(this.ReplaceWindow_VisibleChanged);
            base.ResumeLayout(false);
            base.PerformLayout();
        }
    }
}
