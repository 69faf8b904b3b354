/*
 * Shows a label and a text box filled with a default number; on closing it leaves Number, Cancel
 * and Error for the caller to read. OK parses the trimmed text and records whether it is a whole
 * number of at least 1. Cancel, or closing from the title bar, leaves Cancel at 0.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using G_TXD.Properties;

namespace G_TXD
{
    /// <summary>
    /// Asks for one whole number. Cancel is 0 when the window is dismissed and 1 after OK; Error
    /// is 1 when the OK'd text is not a whole number of at least 1 (it is used as a level count).
    /// The caller passes the cancel button's text before the OK button's.
    /// </summary>
    public class NumberWindow : Form
    {
        private IContainer components;
        private Label numberLabel;
        private TextBox numberTextBox;
        private Button goButton;
        private Button cancelButton;
        /// <summary>
        /// Holds the default until OK is pressed. After OK it holds whatever TryParse wrote, even
        /// when Error is 1.
        /// </summary>
        private int number;
        /// <summary>
        /// Starts at 0, so a close from the title bar reads the same as pressing Cancel.
        /// </summary>
        private int cancel = 0;
        private int error = 0;

        public NumberWindow(string title, string label, string cancelText, string okText, int defaultNumber)
        {
            this.InitializeComponent();
            this.Text = title;
            this.numberLabel.Text = label;
            this.cancelButton.Text = cancelText;
            this.goButton.Text = okText;
            this.number = defaultNumber;
            this.numberTextBox.Text = defaultNumber.ToString();
        }

        public int Number
        {
            get { return this.number; }
        }

        public int Cancel
        {
            get { return this.cancel; }
        }

        public int Error
        {
            get { return this.error; }
        }

        private void goButton_Click(object sender, EventArgs e)
        {
            this.cancel = 1;
            // TryParse writes straight into number: "  12 " gives 12 with Error 0, "-3" gives -3
            // with Error 1, and "abc" gives 0 with Error 1, replacing the default.
            if (int.TryParse(this.numberTextBox.Text.Trim(), out this.number) && this.number >= 1)
                this.error = 0;
            else
                this.error = 1;
            base.Close();
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            this.cancel = 0;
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
        /// goButton is the AcceptButton, so Enter in the text box runs goButton_Click. The button
        /// texts come only from the constructor's arguments.
        /// </summary>
        private void InitializeComponent()
        {
            this.numberLabel = new Label();
            this.numberTextBox = new TextBox();
            this.goButton = new Button();
            this.cancelButton = new Button();
            base.SuspendLayout();
            this.numberLabel.AutoSize = true;
            this.numberLabel.Location = new Point(12, 9);
            this.numberLabel.Name = "numberLabel";
            this.numberTextBox.Location = new Point(12, 30);
            this.numberTextBox.Name = "numberTextBox";
            this.numberTextBox.Size = new Size(222, 20);
            this.numberTextBox.TabIndex = 0;
            this.cancelButton.Image = Resources.delete_16x16;
            this.cancelButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.cancelButton.Location = new Point(10, 62);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new Size(106, 24);
            this.cancelButton.TabIndex = 2;
            this.cancelButton.TextAlign = ContentAlignment.MiddleRight;
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new EventHandler(this.cancelButton_Click);
            this.goButton.Image = Resources.check_16x16;
            this.goButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.goButton.Location = new Point(128, 62);
            this.goButton.Name = "goButton";
            this.goButton.Size = new Size(106, 24);
            this.goButton.TabIndex = 1;
            this.goButton.TextAlign = ContentAlignment.MiddleRight;
            this.goButton.UseVisualStyleBackColor = true;
            this.goButton.Click += new EventHandler(this.goButton_Click);
            base.AcceptButton = this.goButton;
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new Size(246, 98);
            base.Controls.Add(this.numberLabel);
            base.Controls.Add(this.numberTextBox);
            base.Controls.Add(this.goButton);
            base.Controls.Add(this.cancelButton);
            base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            base.Name = "NumberWindow";
            base.ShowInTaskbar = false;
            base.StartPosition = FormStartPosition.CenterScreen;
            base.ResumeLayout(false);
            base.PerformLayout();
        }
    }
}
