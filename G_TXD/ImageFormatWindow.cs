/*
 * Shows a small fixed dialog with five radio buttons and lets the caller read back the chosen
 * image format code and whether the dialog was cancelled. The constructor translates the captions
 * through the parent form's language lookup and checks the button that matches the stored
 * "lastFormat" setting. Each radio button's CheckedChanged handler writes its code into format. OK
 * writes that code back to the settings and closes, while Cancel sets cancelled to -1 and closes
 * without saving. The caller reads Format and Cancelled after the window closes.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using G_TXD.Properties;

namespace G_TXD
{
    /// <summary>
    /// Dialog for picking the export image format. Format codes are 0 BMP, 1 JPEG, 2 TGA, 3 PNG and
    /// 4 DDS, and the "lastFormat" setting stores the same codes.
    /// </summary>
    public class ImageFormatWindow : Form
    {
        private IContainer components;
        private Button cancelButton;
        private Label formatLabel;
        private Button goButton;
        private RadioButton rbBMP;
        private RadioButton rbJPG;
        private RadioButton rbTGA;
        private RadioButton rbPNG;
        private RadioButton rbDDS;
        private frmMain parentForm;
        /// <summary>
        /// Stays 0 unless the Cancel button sets it to -1.
        /// </summary>
        private int cancelled;
        /// <summary>
        /// Code of the checked radio button. Only the CheckedChanged handlers write it, so it stays
        /// 0 until one of them runs.
        /// </summary>
        private int format;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.formatLabel = new Label();
            this.goButton = new Button();
            this.cancelButton = new Button();
            this.rbBMP = new RadioButton();
            this.rbJPG = new RadioButton();
            this.rbTGA = new RadioButton();
            this.rbPNG = new RadioButton();
            this.rbDDS = new RadioButton();
            base.SuspendLayout();
            this.formatLabel.AutoSize = true;
            this.formatLabel.Location = new Point(12, 9);
            this.formatLabel.Name = "formatLabel";
            this.formatLabel.Size = new Size(108, 13);
            this.formatLabel.TabIndex = 6;
            this.formatLabel.Text = "Ouput image format...";
            this.goButton.Image = Resources.check_16x16;
            this.goButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.goButton.Location = new Point(122, 174);
            this.goButton.Name = "goButton";
            this.goButton.Size = new Size(106, 24);
            this.goButton.TabIndex = 7;
            this.goButton.Text = "OK";
            this.goButton.TextAlign = ContentAlignment.MiddleRight;
            this.goButton.UseVisualStyleBackColor = true;
            this.goButton.Click += new EventHandler(this.goButton_Click);
            this.cancelButton.Image = Resources.delete_16x16;
            this.cancelButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.cancelButton.Location = new Point(10, 174);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new Size(106, 24);
            this.cancelButton.TabIndex = 5;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.TextAlign = ContentAlignment.MiddleRight;
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new EventHandler(this.cancelButton_Click);
            this.rbBMP.AutoSize = true;
            this.rbBMP.Location = new Point(12, 37);
            this.rbBMP.Name = "rbBMP";
            this.rbBMP.Size = new Size(92, 17);
            this.rbBMP.TabIndex = 8;
            this.rbBMP.TabStop = true;
            this.rbBMP.Text = "Bitmap  - .bmp";
            this.rbBMP.UseVisualStyleBackColor = true;
            this.rbBMP.CheckedChanged += new EventHandler(this.rbBMP_CheckedChanged);
            this.rbJPG.AutoSize = true;
            this.rbJPG.Location = new Point(12, 60);
            this.rbJPG.Name = "rbJPG";
            this.rbJPG.Size = new Size(87, 17);
            this.rbJPG.TabIndex = 9;
            this.rbJPG.TabStop = true;
            this.rbJPG.Text = "JPEG    - .jpg";
            this.rbJPG.UseVisualStyleBackColor = true;
            this.rbJPG.CheckedChanged += new EventHandler(this.rbJPG_CheckedChanged);
            this.rbTGA.AutoSize = true;
            this.rbTGA.Location = new Point(12, 83);
            this.rbTGA.Name = "rbTGA";
            this.rbTGA.Size = new Size(89, 17);
            this.rbTGA.TabIndex = 10;
            this.rbTGA.TabStop = true;
            this.rbTGA.Text = "TGA      - .tga";
            this.rbTGA.UseVisualStyleBackColor = true;
            this.rbTGA.CheckedChanged += new EventHandler(this.rbTGA_CheckedChanged);
            this.rbPNG.AutoSize = true;
            this.rbPNG.Location = new Point(12, 106);
            this.rbPNG.Name = "rbPNG";
            this.rbPNG.Size = new Size(93, 17);
            this.rbPNG.TabIndex = 11;
            this.rbPNG.TabStop = true;
            this.rbPNG.Text = "PNG      - .png";
            this.rbPNG.UseVisualStyleBackColor = true;
            this.rbPNG.CheckedChanged += new EventHandler(this.rbPNG_CheckedChanged);
            this.rbDDS.AutoSize = true;
            this.rbDDS.Location = new Point(12, 129);
            this.rbDDS.Name = "rbDDS";
            this.rbDDS.Size = new Size(92, 17);
            this.rbDDS.TabIndex = 12;
            this.rbDDS.TabStop = true;
            this.rbDDS.Text = "DirectX  - .dds";
            this.rbDDS.UseVisualStyleBackColor = true;
            this.rbDDS.CheckedChanged += new EventHandler(this.rbDDS_CheckedChanged);
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new Size(243, 215);
            base.Controls.Add(this.rbDDS);
            base.Controls.Add(this.rbPNG);
            base.Controls.Add(this.rbTGA);
            base.Controls.Add(this.rbJPG);
            base.Controls.Add(this.rbBMP);
            base.Controls.Add(this.goButton);
            base.Controls.Add(this.formatLabel);
            base.Controls.Add(this.cancelButton);
            base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            base.Name = "ImageFormatWindow";
            base.ShowInTaskbar = false;
            base.StartPosition = FormStartPosition.CenterScreen;
            this.Text = " G-TXD";
            base.Load += new EventHandler(this.ImageFormatWindow_Load);
            base.ResumeLayout(false);
            base.PerformLayout();
        }

        /// <summary>
        /// Reads parentForm's language and settings at once, so both must be ready before this
        /// window is built.
        /// </summary>
        public ImageFormatWindow(frmMain parentForm)
        {
            // The CheckedChanged handlers are wired inside InitializeComponent, so it must run
            // before the switch below. Checking a button there then also sets format.
            this.InitializeComponent();
            this.parentForm = parentForm;
            // Each caption is looked up by key in the parent form's language table, and the label
            // gets an ellipsis added.
            this.formatLabel.Text = parentForm.language.getValue("0188") + "...";
            this.cancelButton.Text = parentForm.language.getValue("0106");
            this.goButton.Text = parentForm.language.getValue("0189");
            // A stored value outside 0 to 4 checks no button, and format keeps its default 0
            // (BMP). A non-numeric string makes Convert.ToInt32 throw FormatException.
            switch (Convert.ToInt32(parentForm.settings.getValue("lastFormat")))
            {
                // Example: a stored "3" reaches case 3 and checks rbPNG, whose handler sets format
                // to 3. Each case returns because nothing follows the switch.
                case 0:
                    this.rbBMP.Checked = true;
                    return;

                case 1:
                    this.rbJPG.Checked = true;
                    return;

                case 2:
                    this.rbTGA.Checked = true;
                    return;

                case 3:
                    this.rbPNG.Checked = true;
                    return;

                case 4:
                    this.rbDDS.Checked = true;
                    return;
            }
        }

        private void ImageFormatWindow_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Cancel does not reset this value, so it still holds the checked code after a cancel.
        /// Cancelled tells the two kinds of close apart.
        /// </summary>
        public int Format
        {
            get
            {
                return this.format;
            }
        }

        /// <summary>
        /// -1 only after the Cancel button. Every other way of closing leaves 0.
        /// </summary>
        public int Cancelled
        {
            get
            {
                return this.cancelled;
            }
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            this.cancelled = -1;
            base.Close();
        }

        /// <summary>
        /// Unchecking a button also raises CheckedChanged, so each handler tests Checked first.
        /// Only the button being turned on writes its code, and the one being turned off leaves
        /// format alone.
        /// </summary>
        private void rbBMP_CheckedChanged(object sender, EventArgs e)
        {
            if (this.rbBMP.Checked)
            {
                this.format = 0;
            }
        }

        private void rbJPG_CheckedChanged(object sender, EventArgs e)
        {
            if (this.rbJPG.Checked)
            {
                this.format = 1;
            }
        }

        /// <summary>
        /// The handlers are not in code order. DDS is 4, after PNG's 3.
        /// </summary>
        private void rbDDS_CheckedChanged(object sender, EventArgs e)
        {
            if (this.rbDDS.Checked)
            {
                this.format = 4;
            }
        }

        private void rbTGA_CheckedChanged(object sender, EventArgs e)
        {
            if (this.rbTGA.Checked)
            {
                this.format = 2;
            }
        }

        private void rbPNG_CheckedChanged(object sender, EventArgs e)
        {
            if (this.rbPNG.Checked)
            {
                this.format = 3;
            }
        }

        private void goButton_Click(object sender, EventArgs e)
        {
            // The code is saved as text and parsed back in the constructor, so the numbering in
            // the handlers must match the switch there.
            this.parentForm.settings.setValue("lastFormat", this.format.ToString());
            // Closing any other way, such as the title bar button, skips this save and leaves the
            // stored code as it was.
            base.Close();
        }
    }
}
