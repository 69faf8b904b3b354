/*
 * Lists the texture and mask names that a chosen model file's materials use, and marks each one by
 * whether the main window's selected archive holds it. The open button sets up frmMain's shared
 * file dialog, saves the chosen folder in settings and passes the file to checkModel. checkModel
 * loads the model, walks its geometries and then their materials, and sends each name through
 * addName, which skips blanks and repeats using one seen list per load. markNames runs only after
 * a load that did not throw; it sets each row's icon and color and writes the summary line.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DFF;
using G_TXD.Properties;

namespace G_TXD
{
    /// <summary>
    /// Modeless check of a model file against the selected archive: every texture and mask name
    /// the model's materials use is listed once, marked by whether the archive holds it (names
    /// compared in lower case).
    /// </summary>
    public class DFFCheck : Form
    {
        private IContainer components;
        private Button openButton;
        private Label modelLabel;
        private ListView namesListView;
        private ColumnHeader nameColumn;
        private ColumnHeader kindColumn;
        private ImageList marksImageList;
        private Label infoLabel;
        private Button closeButton;
        /// <summary>
        /// Supplies the language strings, settings, shared file dialogs and archive list; this form
        /// reads them but does not own them.
        /// </summary>
        private frmMain parentForm;
        private CommonTools.CommonTools commonTools = new CommonTools.CommonTools();

        public DFFCheck(frmMain parentForm)
        {
            this.InitializeComponent();
            this.parentForm = parentForm;
            this.Text = " G-TXD - " + parentForm.language.getValue("0245");
            this.openButton.Text = parentForm.language.getValue("0415");
            this.nameColumn.Text = parentForm.language.getValue("0175");
            this.kindColumn.Text = parentForm.language.getValue("0416");
            this.closeButton.Text = parentForm.language.getValue("0009");
            this.modelLabel.Text = "";
            this.infoLabel.Text = "";
        }

        private void openButton_Click(object sender, EventArgs e)
        {
            // The dialog belongs to frmMain and other windows use it too, so each property is set
            // again here, and FileName is cleared so an earlier pick is not offered.
            this.parentForm.openFileDialog1.Title = this.openButton.Text;
            this.parentForm.openFileDialog1.FileName = "";
            this.parentForm.openFileDialog1.Multiselect = false;
            this.parentForm.openFileDialog1.Filter = "DFF Model|*.dff";
            this.parentForm.openFileDialog1.InitialDirectory = this.parentForm.settings.getValue("lastDFFAdd");
            if (this.parentForm.openFileDialog1.ShowDialog() != DialogResult.Cancel)
            {
                // The folder is saved before the model is read, so the next open starts there even
                // if loading fails.
                this.parentForm.settings.setValue("lastDFFAdd", this.commonTools.getDirectoryFromPath(this.parentForm.openFileDialog1.FileName));
                this.checkModel(this.parentForm.openFileDialog1.FileName);
            }
        }

        private void checkModel(string file)
        {
            // Rows from an earlier model are removed first so they never mix with this one.
            this.namesListView.Items.Clear();
            this.modelLabel.Text = this.commonTools.getFileNameFromPath(file);
            DFFModel model = new DFFModel(file, 0);
            try
            {
                model.loadFile();
                // Keys are the lowercase name, a bar and the mask flag. "Wall" and "wall" used as
                // textures give the single key "wall|False", and the row keeps the first spelling;
                // the same name used as a texture and as a mask gives two rows.
                List<string> seen = new List<string>();
                // A model with no clump or geometry list ends with an empty list, and markNames
                // then reports 0/0.
                if (model.Clump != null && model.Clump.GeometryList != null)
                {
                    foreach (RWGeometry geometry in model.Clump.GeometryList.Geometry)
                    {
                        if (geometry == null || geometry.MaterialList == null)
                            continue;
                        foreach (RWMaterial material in geometry.MaterialList.Materials)
                        {
                            if (material == null || material.Texture == null)
                                continue;
                            // Strings[0] is the texture name and Strings[1] the mask name.
                            this.addName(material.Texture.Strings[0], false, seen);
                            this.addName(material.Texture.Strings[1], true, seen);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Rows added before the exception are removed, and markNames is never reached on
                // this path.
                this.namesListView.Items.Clear();
                this.infoLabel.Text = this.parentForm.language.getValue("0417") + " " + ex.Message;
                return;
            }
            finally
            {
                // Dispose is called only when the load got as far as setting Clump.
                if (model.Clump != null)
                    model.Dispose();
            }
            this.markNames();
        }

        private void addName(RWString name, bool mask, List<string> seen)
        {
            // Empty or whitespace-only names are skipped.
            if (name == null || name.Value.Trim() == "" || seen.Contains(name.Value.ToLower() + "|" + mask))
                return;
            seen.Add(name.Value.ToLower() + "|" + mask);
            ListViewItem item = new ListViewItem(name.Value);
            item.SubItems.Add(this.parentForm.language.getValue(mask ? "0242" : "0160"));
            // The mask flag is kept in Tag; markNames reads it back as a bool to decide whether
            // alpha names also count as a match.
            item.Tag = mask;
            this.namesListView.Items.Add(item);
        }

        /// <summary>
        /// Marks each listed name found in the selected archive and counts them. A mask is also
        /// found as the alpha name of a texture, since the archive keeps a texture's mask in it.
        /// </summary>
        private void markNames()
        {
            // With no archive selected (-1), the rows get no icon or color, and infoLabel keeps
            // its earlier text.
            if (this.parentForm.SelectedArchive == -1)
                return;
            Archive archive = this.parentForm.TextureArchives[this.parentForm.SelectedArchive];
            List<string> held = new List<string>();
            List<string> alphas = new List<string>();
            // A null texture array leaves both lists empty, so every row is marked as missing.
            if (archive.TextureArchive.Textures != null)
            {
                foreach (TXD.TXDTexture texture in archive.TextureArchive.Textures)
                {
                    if (texture == null)
                        continue;
                    // Both lists hold lowercase names, so the lookups below lowercase the row text
                    // before comparing.
                    held.Add(texture.LowerTextureName);
                    alphas.Add(texture.LowerAlphaName);
                }
            }
            int found = 0;
            foreach (ListViewItem item in this.namesListView.Items)
            {
                // A mask row "GlassA" matches a texture named "glassa", or a texture whose alpha
                // name is "glassa"; a texture row matches texture names only.
                bool holds = held.Contains(item.Text.ToLower()) || ((bool)item.Tag && alphas.Contains(item.Text.ToLower()));
                // Index 0 is the check icon and 1 the delete icon, in the order they were added to
                // marksImageList.
                item.ImageIndex = holds ? 0 : 1;
                item.ForeColor = holds ? SystemColors.WindowText : Color.Red;
                if (holds)
                    found++;
            }
            // With 3 of 5 names found, this reads "3/5", then the translated text and the archive
            // tab's title.
            this.infoLabel.Text = found + "/" + this.namesListView.Items.Count + " " + this.parentForm.language.getValue("0418") + " " + archive.Tab.Title;
        }

        private void closeButton_Click(object sender, EventArgs e)
        {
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
        /// The texts set here are replaced by the translated ones in the constructor; only
        /// modelLabel and infoLabel start empty.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            this.openButton = new Button();
            this.modelLabel = new Label();
            this.namesListView = new ListView();
            this.nameColumn = new ColumnHeader();
            this.kindColumn = new ColumnHeader();
            this.marksImageList = new ImageList(this.components);
            this.infoLabel = new Label();
            this.closeButton = new Button();
            base.SuspendLayout();
            this.openButton.Image = Resources.dff_viewer_icon_16x16;
            this.openButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.openButton.Location = new Point(12, 9);
            this.openButton.Name = "openButton";
            this.openButton.Size = new Size(130, 24);
            this.openButton.TabIndex = 0;
            this.openButton.Text = "Open Model...";
            this.openButton.TextAlign = ContentAlignment.MiddleRight;
            this.openButton.UseVisualStyleBackColor = true;
            this.openButton.Click += new EventHandler(this.openButton_Click);
            this.modelLabel.AutoSize = true;
            this.modelLabel.Location = new Point(150, 15);
            this.modelLabel.Name = "modelLabel";
            this.marksImageList.ColorDepth = ColorDepth.Depth32Bit;
            this.marksImageList.ImageSize = new Size(16, 16);
            this.marksImageList.Images.Add(Resources.check_16x16);
            this.marksImageList.Images.Add(Resources.delete_16x16);
            this.nameColumn.Text = "Texture Name";
            this.nameColumn.Width = 200;
            this.kindColumn.Text = "Used As";
            this.kindColumn.Width = 120;
            this.namesListView.Columns.AddRange(new ColumnHeader[] { this.nameColumn, this.kindColumn });
            this.namesListView.FullRowSelect = true;
            this.namesListView.Location = new Point(12, 40);
            this.namesListView.Name = "namesListView";
            this.namesListView.Size = new Size(348, 240);
            this.namesListView.SmallImageList = this.marksImageList;
            this.namesListView.TabIndex = 1;
            this.namesListView.View = View.Details;
            this.infoLabel.AutoSize = true;
            this.infoLabel.Location = new Point(12, 290);
            this.infoLabel.Name = "infoLabel";
            this.closeButton.Image = Resources.close_16x16;
            this.closeButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.closeButton.Location = new Point(260, 310);
            this.closeButton.Name = "closeButton";
            this.closeButton.Size = new Size(100, 24);
            this.closeButton.TabIndex = 2;
            this.closeButton.Text = "Close";
            this.closeButton.TextAlign = ContentAlignment.MiddleRight;
            this.closeButton.UseVisualStyleBackColor = true;
            this.closeButton.Click += new EventHandler(this.closeButton_Click);
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new Size(372, 346);
            base.Controls.Add(this.openButton);
            base.Controls.Add(this.modelLabel);
            base.Controls.Add(this.namesListView);
            base.Controls.Add(this.infoLabel);
            base.Controls.Add(this.closeButton);
            base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            base.Name = "DFFCheck";
            base.ShowInTaskbar = false;
            base.StartPosition = FormStartPosition.CenterScreen;
            this.Text = " G-TXD - DFF Check";
            base.ResumeLayout(false);
            base.PerformLayout();
        }
    }
}
