/*
 * Offers three radio buttons for the game version of a new archive and keeps the choice in
 * Version, which the caller reads once the window has closed. goButton_Click maps the checked
 * button to its index before closing. Cancel, or closing the window from its title bar, leaves the
 * value at -1.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using G_TXD.Properties;

namespace G_TXD
{
    /// <summary>
    /// Asks for the game version of a new archive. Version is 0, 1 or 2 after OK, in the order of
    /// the status bar's game buttons, and -1 when the window is closed any other way.
    /// </summary>
    public class FormatWindow : Form
    {
        private IContainer components;
        private Label versionLabel;
        private RadioButton rbVersion0;
        private RadioButton rbVersion1;
        private RadioButton rbVersion2;
        private Button goButton;
        private Button cancelButton;
        private frmMain parentForm;
        /// <summary>
        /// Starts at -1, so any way of closing the window other than OK reports no choice.
        /// </summary>
        private int version = -1;

        public FormatWindow(frmMain parentForm)
        {
            this.InitializeComponent();
            this.parentForm = parentForm;
            this.versionLabel.Text = parentForm.language.getValue("0234") + "...";
            this.rbVersion0.Text = parentForm.language.getValue("0400");
            this.rbVersion1.Text = parentForm.language.getValue("0401");
            this.rbVersion2.Text = parentForm.language.getValue("0402");
            this.cancelButton.Text = parentForm.language.getValue("0106");
            this.goButton.Text = parentForm.language.getValue("0189");
        }

        public int Version
        {
            get { return this.version; }
        }

        private void goButton_Click(object sender, EventArgs e)
        {
            // The final else covers rbVersion2; rbVersion0 starts checked, so pressing OK without
            // changing anything gives 0.
            if (this.rbVersion0.Checked)
                this.version = 0;
            else if (this.rbVersion1.Checked)
                this.version = 1;
            else
                this.version = 2;
            base.Close();
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            // Setting -1 again clears a value that an earlier OK on the same instance may have
            // left.
            this.version = -1;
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
        /// goButton is the AcceptButton, so pressing Enter confirms the currently checked version.
        /// </summary>
        private void InitializeComponent()
        {
            this.versionLabel = new Label();
            this.rbVersion0 = new RadioButton();
            this.rbVersion1 = new RadioButton();
            this.rbVersion2 = new RadioButton();
            this.goButton = new Button();
            this.cancelButton = new Button();
            base.SuspendLayout();
            this.versionLabel.AutoSize = true;
            this.versionLabel.Location = new Point(12, 9);
            this.versionLabel.Name = "versionLabel";
            this.versionLabel.Text = "Game version...";
            this.rbVersion0.Checked = true;
            this.rbVersion0.Image = Resources.gta3_16;
            this.rbVersion0.ImageAlign = ContentAlignment.MiddleLeft;
            this.rbVersion0.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.rbVersion0.Location = new Point(12, 32);
            this.rbVersion0.Name = "rbVersion0";
            this.rbVersion0.Size = new Size(220, 20);
            this.rbVersion0.TabIndex = 0;
            this.rbVersion0.TabStop = true;
            this.rbVersion1.Image = Resources.vc_16;
            this.rbVersion1.ImageAlign = ContentAlignment.MiddleLeft;
            this.rbVersion1.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.rbVersion1.Location = new Point(12, 56);
            this.rbVersion1.Name = "rbVersion1";
            this.rbVersion1.Size = new Size(220, 20);
            this.rbVersion1.TabIndex = 1;
            this.rbVersion2.Image = Resources.sa_16;
            this.rbVersion2.ImageAlign = ContentAlignment.MiddleLeft;
            this.rbVersion2.TextImageRelation = TextImageRelation.ImageBeforeText;
            this.rbVersion2.Location = new Point(12, 80);
            this.rbVersion2.Name = "rbVersion2";
            this.rbVersion2.Size = new Size(220, 20);
            this.rbVersion2.TabIndex = 2;
            this.cancelButton.Image = Resources.delete_16x16;
            this.cancelButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.cancelButton.Location = new Point(10, 112);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new Size(106, 24);
            this.cancelButton.TabIndex = 4;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.TextAlign = ContentAlignment.MiddleRight;
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new EventHandler(this.cancelButton_Click);
            this.goButton.Image = Resources.check_16x16;
            this.goButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.goButton.Location = new Point(128, 112);
            this.goButton.Name = "goButton";
            this.goButton.Size = new Size(106, 24);
            this.goButton.TabIndex = 3;
            this.goButton.Text = "OK";
            this.goButton.TextAlign = ContentAlignment.MiddleRight;
            this.goButton.UseVisualStyleBackColor = true;
            this.goButton.Click += new EventHandler(this.goButton_Click);
            base.AcceptButton = this.goButton;
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new Size(246, 148);
            base.Controls.Add(this.versionLabel);
            base.Controls.Add(this.rbVersion0);
            base.Controls.Add(this.rbVersion1);
            base.Controls.Add(this.rbVersion2);
            base.Controls.Add(this.goButton);
            base.Controls.Add(this.cancelButton);
            base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            base.Name = "FormatWindow";
            base.ShowInTaskbar = false;
            base.StartPosition = FormStartPosition.CenterScreen;
            this.Text = " G-TXD";
            base.ResumeLayout(false);
            base.PerformLayout();
        }
    }
}
