/*
 * Presents one TXD texture archive as a tab in the main form. The constructor loads the archive
 * with the Direct3D device, builds a tab page holding a details ListView whose events, icons and
 * context menu come from the parent form, and fills the rows when textures exist. populateList
 * rebuilds every row and repaintItem rebuilds one, so each row mirrors the texture at the same
 * array index. makeSelectionList saves the selected row indexes and reselectItems restores them,
 * so a save must come first. ChangesMade keeps an asterisk on the tab title in step with the
 * unsaved-changes flag.
 */
using System;
using System.Windows.Forms;
using CommonTools;
using TXD;
using Crownwood.DotNetMagic.Controls;

namespace G_TXD
{
    public class Archive : IDisposable
    {
        private Crownwood.DotNetMagic.Controls.TabPage tabPage;
        private ListViewColumnSorter lvwColumnSorter;
        private frmMain parentForm;
        private TXDArchive archive = null;

        private ExtListView listView;
        private CommonTools.CommonTools commonTools = new CommonTools.CommonTools();
        private int[] selectedIndexes;
        private bool changesMade = false;

        public Archive(string archiveFile, long offset, frmMain parentForm, Microsoft.DirectX.Direct3D.Device device)
        {
            this.parentForm = parentForm;
            archive = new TXDArchive(archiveFile);
            archive.loadFile(device, 0);
            tabPage = new Crownwood.DotNetMagic.Controls.TabPage();
            tabPage.Title = commonTools.getFileNameFromPath(archiveFile);
            tabPage.ToolTip = archiveFile;
            tabPage.AllowDrop = true;
            // Drop handling goes to the parent form, so files dropped on the tab or on the list
            // below are treated alike.
            tabPage.DragEnter += new DragEventHandler(parentForm.fileDragEnter);
            tabPage.DragDrop += new DragEventHandler(parentForm.fileDrop);

            listView = new ExtListView();
            listView.View = View.Details;
            // Header texts are looked up by id in the parent's language table; the column keys
            // stay fixed whatever the language.
            listView.Columns.Add("name", parentForm.language.getValue("0160"), 165);
            listView.Columns.Add("depth", parentForm.language.getValue("0161"), 45);
            listView.Columns.Add("size", parentForm.language.getValue("0062"), 65);
            listView.Dock = DockStyle.Fill;
            listView.ColumnClick += new ColumnClickEventHandler(parentForm.columnClick);
            listView.Click += new EventHandler(parentForm.listingClick);
            // Both events go to listingClick, so it runs for mouse clicks and for selection
            // changes made with the keyboard.
            listView.SelectedIndexChanged += new EventHandler(parentForm.listingClick);
            listView.DragEnter += new DragEventHandler(parentForm.fileDragEnter);
            listView.DragDrop += new DragEventHandler(parentForm.fileDrop);
            listView.MouseWheel += new MouseEventHandler(parentForm.archivesMouseDown);
            listView.AllowDrop = true;
            listView.FullRowSelect = true;
            listView.SmallImageList = parentForm.imageList1;
            listView.ContextMenuStrip = parentForm.archiveContextMenu;

            // populateList reads Textures.Length, so a null or empty texture array leaves the list
            // empty instead.
            if (archive.Textures != null && archive.Textures.Length > 0)
                this.populateList();
            tabPage.Controls.Add(listView);
        }

        public void populateList()
        {
            listView.Items.Clear();
            // Row i is built from texture i, which is what lets repaintItem and the saved
            // selection indexes address textures by row index.
            for (int i = 0; i < archive.Textures.Length; i++)
            {
                // Stops the whole fill at the first null slot; later textures get no row even if
                // they are set.
                if (archive.Textures[i] == null)
                    return;
                ListViewItem item = new ListViewItem(archive.Textures[i].TextureName);
                // Appends "bit" to BytesPerPixel as stored, so a value of 32 reads "32bit".
                item.SubItems.Add(archive.Textures[i].BytesPerPixel.ToString() + "bit");
                item.SubItems.Add(archive.Textures[i].Width + " x " + archive.Textures[i].Height);
                if (archive.Textures[i].UsingAlpha)
                    item.ImageKey = "blue";
                else
                    item.ImageKey = "orange";
                listView.Items.Add(item);
            }
        }

        /// <summary>
        /// Repaint an item on the ListView
        /// </summary>
        /// <param name="index">index to repaint</param>
        public void repaintItem(int index)
        {
            ListViewItem item = new ListViewItem(archive.Textures[index].TextureName);
            item.SubItems.Add(archive.Textures[index].BytesPerPixel.ToString() + "bit");
            item.SubItems.Add(archive.Textures[index].Width + " x " + archive.Textures[index].Height);
            if (archive.Textures[index].UsingAlpha)
                item.ImageKey = "blue";
            else
                item.ImageKey = "orange";
            // Replaces the row in place, so index must be valid both for Textures and for the
            // current rows.
            listView.Items[index] = item;

        }

        public void Dispose()
        {
            archive.Dispose();
            listView.Dispose();
            tabPage.Dispose();
        }

        public void makeSelectionList()
        {
            // An empty selection yields an empty array, so a later reselectItems only clears.
            this.selectedIndexes = new int[listView.SelectedItems.Count];
            for (int i = 0; i < this.selectedIndexes.Length; i++)
            {
                this.selectedIndexes[i] = listView.SelectedItems[i].Index;
            }
        }
        public void unselectAll()
        {
            for (int i = 0; i < listView.Items.Count; i++)
            {
                listView.Items[i].Selected = false;
            }
        }
        public void reselectItems()
        {
            // Clearing first makes the restored selection exact; selectedIndexes must already be
            // set and every saved index must still be a valid row.
            unselectAll();
            for (int i = 0; i < this.selectedIndexes.Length; i++)
            {
                this.listView.Items[this.selectedIndexes[i]].Selected = true;
            }
        }

        public int[] SelectedIndexes
        {
            get { return this.selectedIndexes; }
            set { this.selectedIndexes = value; }
        }

        /// <summary>
        /// Only stored here; nothing in this class attaches it to the list view.
        /// </summary>
        public ListViewColumnSorter Sorter
        {
            get { return lvwColumnSorter; }
            set { lvwColumnSorter = value; }
        }

        public Crownwood.DotNetMagic.Controls.TabPage Tab
        {
            get { return this.tabPage; }
        }

        public System.Windows.Forms.ListView ListViewControl
        {
            get { return listView; }
        }

        public TXDArchive TextureArchive
        {
            get { return this.archive; }
        }

        /// <summary>
        /// Keep track of changes made to the tab
        /// </summary>
        public bool ChangesMade
        {
            get { return this.changesMade; }
            set
            {
                this.changesMade = value;
                if (changesMade)
                {
                    // The EndsWith check keeps repeated true assignments from adding a second
                    // asterisk.
                    if (!this.tabPage.Title.EndsWith("*"))
                        this.tabPage.Title = this.tabPage.Title + "*";
                }
                if (!changesMade)
                {
                    if (this.tabPage.Title.EndsWith("*"))
                        this.tabPage.Title = this.tabPage.Title.Replace("*", "");
                }
            }
        }
    }
}
