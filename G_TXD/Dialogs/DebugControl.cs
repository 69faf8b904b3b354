/*
 * Fills a read-only list with one row per non-null texture in the main window's selected archive,
 * showing each texture's header values as text; the close button only closes the form. The
 * constructor uses SelectedArchive as an index without checking it, so the form must be created
 * only while an archive is selected.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using G_TXD.Properties;

namespace G_TXD.Dialogs
{
    /// <summary>
    /// Debug view of the selected archive: one row per texture with the header values that
    /// frmMain.updateProperties reports for a single texture.
    /// </summary>
    public class DebugControl : Form
    {
        private IContainer components;
        private ListView texturesListView;
        private Button closeButton;

        public DebugControl(frmMain parentForm)
        {
            this.InitializeComponent();
            this.Text = " G-TXD - Debug - " + parentForm.TextureArchives[parentForm.SelectedArchive].Tab.Title;
            // A null texture array leaves the list empty while the title still names the archive.
            TXD.TXDTexture[] textures = parentForm.TextureArchives[parentForm.SelectedArchive].TextureArchive.Textures;
            if (textures == null)
                return;
            foreach (TXD.TXDTexture texture in textures)
            {
                if (texture == null)
                    continue;
                // Sub-items are added in the same order as the column headers built in
                // InitializeComponent, so a change to one needs the same change to the other.
                ListViewItem item = new ListViewItem(texture.TextureName);
                item.SubItems.Add(texture.AlphaUsed.ToString());
                item.SubItems.Add(texture.DXTCNumber.ToString());
                item.SubItems.Add(texture.PlatformID.ToString());
                item.SubItems.Add(texture.RasterFormat.ToString());
                item.SubItems.Add(texture.FilterFlags.ToString());
                item.SubItems.Add(texture.DataSize3.ToString());
                item.SubItems.Add(texture.BytesPerPixel.ToString());
                this.texturesListView.Items.Add(item);
            }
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
        /// All columns are created in a loop at 92 pixels wide, and then the name column is widened
        /// to 150.
        /// </summary>
        private void InitializeComponent()
        {
            this.texturesListView = new ListView();
            this.closeButton = new Button();
            base.SuspendLayout();
            foreach (string column in new string[] { "Texture", "Alpha used", "Compression", "Platform ID", "Raster Format", "Filter Flags", "Data size", "Bytes Per Pixel" })
            {
                this.texturesListView.Columns.Add(column, 92);
            }
            this.texturesListView.Columns[0].Width = 150;
            this.texturesListView.FullRowSelect = true;
            this.texturesListView.GridLines = true;
            this.texturesListView.Location = new Point(12, 12);
            this.texturesListView.Name = "texturesListView";
            this.texturesListView.Size = new Size(800, 300);
            this.texturesListView.TabIndex = 0;
            this.texturesListView.View = View.Details;
            this.closeButton.Image = Resources.close_16x16;
            this.closeButton.ImageAlign = ContentAlignment.MiddleLeft;
            this.closeButton.Location = new Point(712, 320);
            this.closeButton.Name = "closeButton";
            this.closeButton.Size = new Size(100, 24);
            this.closeButton.TabIndex = 1;
            this.closeButton.Text = "Close";
            this.closeButton.TextAlign = ContentAlignment.MiddleRight;
            this.closeButton.UseVisualStyleBackColor = true;
            this.closeButton.Click += new EventHandler(this.closeButton_Click);
            base.AcceptButton = this.closeButton;
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new Size(824, 356);
            base.Controls.Add(this.texturesListView);
            base.Controls.Add(this.closeButton);
            base.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            base.Name = "DebugControl";
            base.ShowInTaskbar = false;
            base.StartPosition = FormStartPosition.CenterScreen;
            this.Text = " G-TXD - Debug";
            base.ResumeLayout(false);
            base.PerformLayout();
        }
    }
}
