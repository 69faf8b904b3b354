/*
 * Lists changed files in a checked list box and records which of three outcomes the user chose:
 * save all, save none or cancel. The caller fills FilesList, shows the window, then reads Cancel
 * and SaveNone. Both false means save all, SaveNone alone means save none, and both true means
 * cancel. The FormClosing handler runs on every close and turns any close that came from neither
 * Save All nor Save None into the cancel pair. The constructor translates the captions through the
 * parent form's language lookup.
 */
using System.Windows.Forms;
using System.ComponentModel;

namespace G_TXD
{
    /// <summary>
    /// Asks which changed files to save. Read Cancel, SaveNone and FilesList after the dialog
    /// closes.
    /// </summary>
    public class SaveWindow : Form
    {
        private frmMain parentForm;
        private CheckedListBox filesListBox;
        private bool cancel;
        private bool saveNone;
        private IContainer components;
        private Label infoLabel;
        private Button allButton;
        private Button noneButton;
        private ContextMenuStrip contextMenuStrip1;
        private ToolStripMenuItem selectAllToolStripMenuItem;
        private ToolStripMenuItem invertSelectionToolStripMenuItem;
        private ToolStripMenuItem selectNoneToolStripMenuItem;

        public SaveWindow(frmMain parentForm)
        {
            InitializeComponent();
            this.parentForm = parentForm;

            // These assignments overwrite the captions set in InitializeComponent, so they must
            // come after that call.
            this.Text = " G-TXD - " + parentForm.language.getValue("0217");
            this.infoLabel.Text = parentForm.language.getValue("0211");
            this.allButton.Text = parentForm.language.getValue("0212");
            this.noneButton.Text = parentForm.language.getValue("0213");
        }

        /// <summary>
        /// Sets only cancel. The closing handler then also sets saveNone, which gives the caller
        /// the cancel pair.
        /// </summary>
        private void button1_Click(object sender, System.EventArgs e)
        {
            this.cancel = true;
            this.Close();
        }

        private void noneButton_Click(object sender, System.EventArgs e)
        {
            this.saveNone = true;
            this.Close();
        }

        /// <summary>
        /// Leaves both Cancel and SaveNone false. That pair is what marks the save-all choice.
        /// </summary>
        private void allButton_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// A close by the title bar's close button, with neither button chosen, cancels: nothing
        /// is saved.
        /// </summary>
        private void SaveWindow_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Save All's button carries DialogResult.OK, which the form takes on when that button
            // is clicked, so a Save All or Save None close passes this test unchanged. Example: a
            // title bar close leaves DialogResult at None and saveNone false, so both flags become
            // true.
            if (this.DialogResult != DialogResult.OK && !this.saveNone)
                this.cancel = this.saveNone = true;
        }

        public bool Cancel
        {
            get { return this.cancel; }
        }

        /// <summary>
        /// Returns the list box shown in the dialog, so items and check states can be set before
        /// showing and read afterwards.
        /// </summary>
        public CheckedListBox FilesList
        {
            // Returns the same box the dialog displays, so check states the user sets can be read
            // here after the window closes.
            get { return this.filesListBox; }
            set { this.filesListBox = value; }
        }

        /// <summary>
        /// Set by the Save None button here, and with Cancel when the window is closed without a
        /// choice. The public setter lets a reused instance be reset to false.
        /// </summary>
        public bool SaveNone
        {
            get { return this.saveNone; }
            set { this.saveNone = value; }
        }

        private void selectAllToolStripMenuItem_Click(object sender, System.EventArgs e)
        {

        }

        private void invertSelectionToolStripMenuItem_Click(object sender, System.EventArgs e)
        {

        }

        private void selectNoneToolStripMenuItem_Click(object sender, System.EventArgs e)
        {

        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.infoLabel = new System.Windows.Forms.Label();
            this.filesListBox = new System.Windows.Forms.CheckedListBox();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.selectAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.invertSelectionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.selectNoneToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.noneButton = new System.Windows.Forms.Button();
            this.allButton = new System.Windows.Forms.Button();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();
            // infoLabel
            this.infoLabel.AutoSize = true;
            this.infoLabel.Location = new System.Drawing.Point(12, 9);
            this.infoLabel.Name = "infoLabel";
            this.infoLabel.Size = new System.Drawing.Size(180, 13);
            this.infoLabel.TabIndex = 1;
            this.infoLabel.Text = "Save changes to the following files...";
            // filesListBox
            this.filesListBox.ContextMenuStrip = this.contextMenuStrip1;
            this.filesListBox.FormattingEnabled = true;
            this.filesListBox.Location = new System.Drawing.Point(12, 27);
            this.filesListBox.Name = "filesListBox";
            this.filesListBox.Size = new System.Drawing.Size(585, 199);
            this.filesListBox.TabIndex = 2;
            // contextMenuStrip1
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.selectAllToolStripMenuItem,
            this.invertSelectionToolStripMenuItem,
            this.selectNoneToolStripMenuItem});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(157, 70);
            // selectAllToolStripMenuItem
            this.selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem";
            this.selectAllToolStripMenuItem.Size = new System.Drawing.Size(156, 22);
            this.selectAllToolStripMenuItem.Text = "Select All";
            this.selectAllToolStripMenuItem.Click += new System.EventHandler(this.selectAllToolStripMenuItem_Click);
            // invertSelectionToolStripMenuItem
            this.invertSelectionToolStripMenuItem.Name = "invertSelectionToolStripMenuItem";
            this.invertSelectionToolStripMenuItem.Size = new System.Drawing.Size(156, 22);
            this.invertSelectionToolStripMenuItem.Text = "Invert Selection";
            this.invertSelectionToolStripMenuItem.Click += new System.EventHandler(this.invertSelectionToolStripMenuItem_Click);
            // selectNoneToolStripMenuItem
            this.selectNoneToolStripMenuItem.Name = "selectNoneToolStripMenuItem";
            this.selectNoneToolStripMenuItem.Size = new System.Drawing.Size(156, 22);
            this.selectNoneToolStripMenuItem.Text = "Select None";
            this.selectNoneToolStripMenuItem.Click += new System.EventHandler(this.selectNoneToolStripMenuItem_Click);
            // noneButton
            this.noneButton.Image = global::G_TXD.Properties.Resources.save_none_16x16;
            this.noneButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.noneButton.Location = new System.Drawing.Point(488, 237);
            this.noneButton.Name = "noneButton";
            this.noneButton.Size = new System.Drawing.Size(109, 29);
            this.noneButton.TabIndex = 4;
            this.noneButton.Text = "Save None";
            this.noneButton.UseVisualStyleBackColor = true;
            this.noneButton.Click += new System.EventHandler(this.noneButton_Click);
            // allButton
            this.allButton.Image = global::G_TXD.Properties.Resources.save_all_16x16;
            this.allButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.allButton.Location = new System.Drawing.Point(373, 237);
            this.allButton.Name = "allButton";
            this.allButton.Size = new System.Drawing.Size(109, 29);
            this.allButton.TabIndex = 3;
            this.allButton.Text = "Save All";
            this.allButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.allButton.UseVisualStyleBackColor = true;
            this.allButton.Click += new System.EventHandler(this.allButton_Click);
            // SaveWindow
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(609, 278);
            this.Controls.Add(this.filesListBox);
            this.Controls.Add(this.noneButton);
            this.Controls.Add(this.infoLabel);
            this.Controls.Add(this.allButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "SaveWindow";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = " G-TXD - Save Changes";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.SaveWindow_FormClosing);
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
