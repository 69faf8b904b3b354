/*
 * Each listed hit carries its SearchResult in Tag, so the selection and Mip maps handlers can find
 * the archive and texture again. The selection handler and Restore share selectionSaved: the first
 * selection that is not empty saves the main form's selections once, and Restore puts them back
 * and allows a new save. updateButtons ties Mip maps to chosen hits and Restore to a waiting saved
 * selection.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using G_TXD.Properties;

namespace G_TXD
{
    /// <summary>
    /// Modeless search over every open archive. The hits of frmMain.searchFor are listed by archive
    /// and texture; choosing hits selects them in their tabs. The first choice saves every
    /// archive's selection (frmMain.unselectAll), and Restore puts it back
    /// (frmMain.restoreSelection). Mip maps rebuilds the chosen hits' levels, archive by archive.
    /// </summary>
    public class SearchWindow : Form
    {
        private IContainer components;
        private Label searchLabel;
        private TextBox searchTextBox;
        private Button searchButton;
        private ListView resultsListView;
        private ColumnHeader archiveColumn;
        private ColumnHeader textureColumn;
        private Label infoLabel;
        private Button mipMapsButton;
        private Button restoreButton;
        private Button closeButton;
        private frmMain parentForm;
        /// <summary>
        /// True while the selections saved by unselectAll wait to be restored.
        /// </summary>
        private bool selectionSaved = false;

        public SearchWindow(frmMain parentForm)
        {
            this.InitializeComponent();
            this.parentForm = parentForm;
            this.Text = " G-TXD - " + parentForm.language.getValue("0013");
            this.searchLabel.Text = parentForm.language.getValue("0410");
            this.searchButton.Text = parentForm.language.getValue("0013");
            this.archiveColumn.Text = parentForm.language.getValue("0411");
            this.textureColumn.Text = parentForm.language.getValue("0160");
            this.mipMapsButton.Text = parentForm.language.getValue("0198");
            this.restoreButton.Text = parentForm.language.getValue("0414");
            this.closeButton.Text = parentForm.language.getValue("0009");
            // Uses the main form's image list so the "blue" and "orange" keys given to each hit
            // find their images.
            this.resultsListView.SmallImageList = parentForm.imageList1;
            this.searchTextBox.Text = parentForm.settings.getValue("lastSearch");
            this.infoLabel.Text = "";
            this.updateButtons();
        }

        private void updateButtons()
        {
            this.mipMapsButton.Enabled = this.resultsListView.SelectedItems.Count != 0;
            this.restoreButton.Enabled = this.selectionSaved;
        }

        private void searchButton_Click(object sender, EventArgs e)
        {
            // Saved before searching, so the next window opens with this text.
            this.parentForm.settings.setValue("lastSearch", this.searchTextBox.Text);
            this.resultsListView.Items.Clear();
            SearchResult[] results = this.parentForm.searchFor(this.searchTextBox.Text);
            // A null result leaves the list empty and shows a message instead of a count.
            if (results == null)
            {
                this.infoLabel.Text = this.parentForm.language.getValue("0413");
                this.updateButtons();
                return;
            }
            for (int i = 0; i < results.Length; i++)
            {
                // Hits are indexes, so they point at the right archive and texture only while
                // TextureArchives and each Textures array keep their order, for example until an
                // archive is closed.
                Archive archive = this.parentForm.TextureArchives[results[i].FileIndex];
                ListViewItem item = new ListViewItem(archive.Tab.Title);
                item.SubItems.Add(archive.TextureArchive.Textures[results[i].TextureIndex].TextureName);
                item.ImageKey = archive.TextureArchive.Textures[results[i].TextureIndex].UsingAlpha ? "blue" : "orange";
                item.Tag = results[i];
                this.resultsListView.Items.Add(item);
            }
            // Three hits, for example, show "3" followed by the localized word.
            this.infoLabel.Text = results.Length + " " + this.parentForm.language.getValue("0412");
            this.updateButtons();
        }

        /// <summary>
        /// Selects exactly the chosen hits in their tabs and leaves the last one's tab shown.
        /// </summary>
        private void resultsListView_SelectedIndexChanged(object sender, EventArgs e)
        {
            // An empty selection, as during Restore, leaves every archive as it is.
            if (this.resultsListView.SelectedItems.Count != 0)
            {
                if (!this.selectionSaved)
                {
                    this.parentForm.unselectAll();
                    this.selectionSaved = true;
                }
                else
                {
                    // Calling frmMain.unselectAll again would save over the original selection
                    // with the previous hits, so later choices clear each archive's selection
                    // directly.
                    for (int i = 0; i < this.parentForm.TextureArchives.Length; i++)
                        this.parentForm.TextureArchives[i].unselectAll();
                }
                foreach (ListViewItem item in this.resultsListView.SelectedItems)
                {
                    SearchResult hit = (SearchResult)item.Tag;
                    // Switching the archive for each hit leaves the tab of the last hit shown.
                    this.parentForm.SelectedArchive = hit.FileIndex;
                    // Relies on each archive's list holding its textures in array order, so
                    // TextureIndex is also the item index.
                    this.parentForm.TextureArchives[hit.FileIndex].ListViewControl.Items[hit.TextureIndex].Selected = true;
                    this.parentForm.TextureArchives[hit.FileIndex].ListViewControl.Items[hit.TextureIndex].EnsureVisible();
                }
            }
            this.updateButtons();
        }

        private void mipMapsButton_Click(object sender, EventArgs e)
        {
            NumberWindow nw = new NumberWindow(" G-TXD - " + this.parentForm.language.getValue("0198"), this.parentForm.language.getValue("0199"), this.parentForm.language.getValue("0106"), this.parentForm.language.getValue("0189"), 2);
            nw.ShowDialog();
            // A Cancel of 0 or an Error of 1 ends with a message and rebuilds nothing.
            if (nw.Cancel == 0)
                this.infoLabel.Text = this.parentForm.language.getValue("0228");
            else if (nw.Error == 1)
                this.infoLabel.Text = this.parentForm.language.getValue("0200");
            else
            {
                // The chosen hits are selected in their tabs, so each archive holding one is made
                // the selected archive in turn and its selection rebuilt.
                for (int i = 0; i < this.parentForm.TextureArchives.Length; i++)
                {
                    if (this.parentForm.TextureArchives[i].ListViewControl.SelectedItems.Count != 0)
                    {
                        this.parentForm.SelectedArchive = i;
                        this.parentForm.searchGenMipMaps(nw.Number);
                    }
                }
                // Reports the number entered, such as "4" plus the message, however many archives
                // were rebuilt.
                this.infoLabel.Text = nw.Number + " " + this.parentForm.language.getValue("0201");
            }
            nw.Dispose();
        }

        private void restoreButton_Click(object sender, EventArgs e)
        {
            // Clearing the hits first raises SelectedIndexChanged with nothing chosen, which
            // changes no archive, so the restored selection is not overwritten.
            this.resultsListView.SelectedItems.Clear();
            this.parentForm.restoreSelection();
            this.selectionSaved = false;
            this.updateButtons();
        }

        private void closeButton_Click(object sender, EventArgs e)
        {
            // Nothing restores a saved selection on close; the tabs keep the hits selected.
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
        /// AcceptButton makes Enter in the search box run the search. HideSelection off keeps the
        /// chosen hits highlighted while focus is in the main form.
        /// </summary>
        private void InitializeComponent()
        {
            this.searchLabel = new Label();
            this.searchTextBox = new TextBox();
            this.searchButton = new Button();
            this.resultsListView = new ListView();
            this.archiveColumn = new ColumnHeader();
            this.textureColumn = new ColumnHeader();
            this.infoLabel = new Label();
            this.mipMapsButton = new Button();
            this.restoreButton = new Button();
            this.closeButton = new Button();
            base.SuspendLayout();
            this.searchLabel.AutoSize = true;
            this.searchLabel.Location = new Point(12, 9);
            this.searchLabel.Name = "searchLabel";
            this.searchLabel.Text = "Texture or alpha name contains";
            this.searchTextBox.Location = new Point(12, 27);
            this.searchTextBox.Name = "searchTextBox";
            this.searchTextBox.Size = new Size(282, 20);
            this.searchTextBox.TabIndex = 0;
            this.searchButton.Image = Resources.find_16x16;
            this.searchButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.searchButton.Location = new Point(300, 25);
            this.searchButton.Name = "searchButton";
            this.searchButton.Size = new Size(100, 24);
            this.searchButton.TabIndex = 1;
            this.searchButton.Text = "Find";
            this.searchButton.TextAlign = ContentAlignment.MiddleRight;
            this.searchButton.UseVisualStyleBackColor = true;
            this.searchButton.Click += new EventHandler(this.searchButton_Click);
            this.archiveColumn.Text = "Archive";
            this.archiveColumn.Width = 160;
            this.textureColumn.Text = "Texture";
            this.textureColumn.Width = 200;
            this.resultsListView.Columns.AddRange(new ColumnHeader[] { this.archiveColumn, this.textureColumn });
            this.resultsListView.FullRowSelect = true;
            this.resultsListView.HideSelection = false;
            this.resultsListView.Location = new Point(12, 56);
            this.resultsListView.Name = "resultsListView";
            this.resultsListView.Size = new Size(388, 220);
            this.resultsListView.TabIndex = 2;
            this.resultsListView.View = View.Details;
            this.resultsListView.SelectedIndexChanged += new EventHandler(this.resultsListView_SelectedIndexChanged);
            this.infoLabel.AutoSize = true;
            this.infoLabel.Location = new Point(12, 282);
            this.infoLabel.Name = "infoLabel";
            this.mipMapsButton.Image = Resources.mipmaps_16x16;
            this.mipMapsButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.mipMapsButton.Location = new Point(12, 304);
            this.mipMapsButton.Name = "mipMapsButton";
            this.mipMapsButton.Size = new Size(140, 24);
            this.mipMapsButton.TabIndex = 3;
            this.mipMapsButton.Text = "Generate Mip Maps";
            this.mipMapsButton.TextAlign = ContentAlignment.MiddleRight;
            this.mipMapsButton.UseVisualStyleBackColor = true;
            this.mipMapsButton.Click += new EventHandler(this.mipMapsButton_Click);
            this.restoreButton.Image = Resources.green_arrow_left_16x16;
            this.restoreButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.restoreButton.Location = new Point(158, 304);
            this.restoreButton.Name = "restoreButton";
            this.restoreButton.Size = new Size(136, 24);
            this.restoreButton.TabIndex = 4;
            this.restoreButton.Text = "Restore Selection";
            this.restoreButton.TextAlign = ContentAlignment.MiddleRight;
            this.restoreButton.UseVisualStyleBackColor = true;
            this.restoreButton.Click += new EventHandler(this.restoreButton_Click);
            this.closeButton.Image = Resources.close_16x16;
            this.closeButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.closeButton.Location = new Point(300, 304);
            this.closeButton.Name = "closeButton";
            this.closeButton.Size = new Size(100, 24);
            this.closeButton.TabIndex = 5;
            this.closeButton.Text = "Close";
            this.closeButton.TextAlign = ContentAlignment.MiddleRight;
            this.closeButton.UseVisualStyleBackColor = true;
            this.closeButton.Click += new EventHandler(this.closeButton_Click);
            base.AcceptButton = this.searchButton;
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new Size(412, 340);
            base.Controls.Add(this.searchLabel);
            base.Controls.Add(this.searchTextBox);
            base.Controls.Add(this.searchButton);
            base.Controls.Add(this.resultsListView);
            base.Controls.Add(this.infoLabel);
            base.Controls.Add(this.mipMapsButton);
            base.Controls.Add(this.restoreButton);
            base.Controls.Add(this.closeButton);
            base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            base.Name = "SearchWindow";
            base.ShowInTaskbar = false;
            base.StartPosition = FormStartPosition.CenterScreen;
            this.Text = " G-TXD - Find";
            base.ResumeLayout(false);
            base.PerformLayout();
        }
    }
}
