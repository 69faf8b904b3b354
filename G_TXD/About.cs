/*
 * Shows the given text in a fixed dialog whose OK button is both accept and cancel, so Enter and
 * Escape close it.
 */
using System.Windows.Forms;

namespace G_TXD
{
    /// <summary>
    /// The about box: the given text and an OK button that closes it.
    /// </summary>
    public class About : Form
    {
        private Label textLabel;
        private Button okButton;

        public About(string text)
        {
            InitializeComponent();
            textLabel.Text = text;
        }

        private void InitializeComponent()
        {
            this.textLabel = new System.Windows.Forms.Label();
            this.okButton = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // textLabel
            this.textLabel.AutoSize = true;
            this.textLabel.Location = new System.Drawing.Point(12, 12);
            this.textLabel.Name = "textLabel";
            // okButton
            this.okButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.okButton.Location = new System.Drawing.Point(232, 166);
            this.okButton.Name = "okButton";
            this.okButton.Size = new System.Drawing.Size(75, 23);
            this.okButton.Text = "OK";
            this.okButton.Image = global::G_TXD.Properties.Resources.check_16x16;
            this.okButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // About
            this.AcceptButton = this.okButton;
            this.CancelButton = this.okButton;
            this.ClientSize = new System.Drawing.Size(319, 201);
            this.Controls.Add(this.textLabel);
            this.Controls.Add(this.okButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "About";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = " G-TXD - About";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
