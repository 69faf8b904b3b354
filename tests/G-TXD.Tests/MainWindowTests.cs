using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Xunit;

namespace G_TXD.Tests
{
    [Collection("editor")]
    public class MainWindowTests : IDisposable
    {
        private readonly string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        private frmMain main;
        private ModalBoxes boxes;

        public MainWindowTests()
        {
            Editor.FreshSettings();
            Directory.CreateDirectory(dir);
            boxes = new ModalBoxes(null);
        }

        public void Dispose()
        {
            if (main != null && !main.IsDisposed)
                main.Close();
            boxes.Dispose();
            File.Delete(Path.Combine(Editor.Home, "language", "testish.lng"));
            Directory.Delete(dir, true);
        }

        private Archive[] Open
        {
            get { return main.TextureArchives ?? new Archive[0]; }
        }

        private Crownwood.DotNetMagic.Controls.TabControl Tabs
        {
            get { return Editor.Get<Crownwood.DotNetMagic.Controls.TabControl>(main, "archivesTabControl"); }
        }

        private void Select(int texture)
        {
            Open[main.SelectedArchive].ListViewControl.Items[texture].Selected = true;
            Application.DoEvents();
        }

        private ToolStripMenuItem Item(string name)
        {
            return Editor.Get<ToolStripMenuItem>(main, name);
        }

        private void Restart()
        {
            main.Close();
            main = Editor.Start();
        }

        [Fact]
        public void StartWritesTheDefaultSettingsAndShowsTheLanguageTexts()
        {
            main = Editor.Start();
            Assert.True(main.Visible);
            Assert.Contains("confirmDelete=true", File.ReadAllText(Editor.SettingsFile, Encoding.Unicode));
            Assert.True(Directory.Exists(Path.Combine(Editor.Home, "temp")));
            Assert.Equal("File", Item("fileToolStripMenuItem").Text);
            Assert.Equal("Reopen Last Session", Item("autoLastOpenedToolStripMenuItem").Text);
            Assert.Equal("G-TXD 1.0 ready", Editor.Status(main));
            Assert.Equal("0 textures", Editor.Get<ToolStripStatusLabel>(main, "SBCount").Text);
            Assert.False(Item("debugToolStripMenuItem").Visible);
        }

        [Fact]
        public void OptionsChosenAreKeptAcrossARestart()
        {
            main = Editor.Start();
            Editor.Click(main, "invertMouseToolStripMenuItem");
            Editor.Click(main, "autoLastOpenedToolStripMenuItem");
            Editor.Click(main, "confirmFileDeleteToolStripMenuItem");
            Editor.Click(main, "showExtraInfoToolStripMenuItem");
            Editor.Click(main, "plainToolStripMenuItem");
            main.Width = 700;
            Restart();
            Assert.False(Item("invertMouseToolStripMenuItem").Checked);
            Assert.False(Item("autoLastOpenedToolStripMenuItem").Checked);
            Assert.False(Item("confirmFileDeleteToolStripMenuItem").Checked);
            Assert.False(Item("showExtraInfoToolStripMenuItem").Checked);
            Assert.True(Item("plainToolStripMenuItem").Checked);
            Assert.False(Item("blackToolStripMenuItem").Checked);
            Assert.Equal(700, main.Width);
        }

        [Fact]
        public void AnotherLanguageIsListedChosenAndKept()
        {
            File.WriteAllText(Path.Combine(Editor.Home, "language", "testish.lng"), "menuName=Testish\r\nicon=\r\n0000=Fichier\r\n0068=prêt\r\n");
            main = Editor.Start();
            ToolStripItem testish = Item("languageToolStripMenuItem").DropDownItems.Cast<ToolStripItem>().Single(i => i.Text == "Testish");
            testish.PerformClick();
            Assert.Equal("Fichier", Item("fileToolStripMenuItem").Text);
            Restart();
            Assert.Equal("Fichier", Item("fileToolStripMenuItem").Text);
            Assert.Equal("G-TXD 1.0 prêt", Editor.Status(main));
        }

        [Fact]
        public void AMissingLanguageFileIsReported()
        {
            main = Editor.Start();
            main.settings.setValue("language", "gone.lng");
            Restart();
            Assert.Contains("Your language file is missing, Please use update to download langauge files", boxes.Said);
        }
    
        [Fact]
        public void OpeningByTheDialogListsTheTexturesAndRemembersTheFile()
        {
            string file = Editor.MakeArchive(dir, "one.txd", "wall:a", "road");
            main = Editor.Start();
            boxes.FilePath = file;
            Editor.Click(main, "openToolStripMenuItem");
            Assert.Equal("Archive opened", Editor.Status(main));
            Assert.Equal(new[] { "wall", "road" }, Open[0].ListViewControl.Items.Cast<ListViewItem>().Select(i => i.Text));
            Assert.Equal("2 textures", Editor.Get<ToolStripStatusLabel>(main, "SBCount").Text);
            Assert.Equal(file, Item("recent1ToolStripMenuItem").Text);
            Assert.Equal(dir, main.settings.getValue("lastOpenPath").TrimEnd('/', '\\'));

            Editor.Click(main, "openToolStripMenuItem");
            Assert.Equal("This archive is already open", Editor.Status(main));
            Assert.Single(Open);
        }

        [Fact]
        public void ArchivesOpenFromTheCommandLineADropTheRecentListAndTheLastSession()
        {
            string one = Editor.MakeArchive(dir, "one.txd", "wall:a");
            string two = Editor.MakeArchive(dir, "two.txd", "sky");
            File.WriteAllText(Path.Combine(dir, "notes.txd.bak"), "");
            main = Editor.Start(one, one, Path.Combine(dir, "notes.txd.bak"));
            Assert.Single(Open);

            Editor.Raise(Tabs, "OnDragDrop", new DragEventArgs(new DataObject(DataFormats.FileDrop, new[] { two }), 0, 0, 0, DragDropEffects.All, DragDropEffects.All));
            Assert.Equal(2, Open.Length);
            Assert.Equal(1, main.SelectedArchive);

            Editor.Click(main, "closeAllToolStripMenuItem");
            Assert.Empty(Open);
            Assert.Equal(0, Tabs.TabPages.Count);
            Editor.Click(main, "recent2ToolStripMenuItem");
            Assert.Equal(one, Open[0].TextureArchive.ArchiveFile);
            Assert.Equal(one, Item("recent1ToolStripMenuItem").Text);
            Assert.Equal(two, Item("recent2ToolStripMenuItem").Text);
            Editor.Click(main, "recent3ToolStripMenuItem");
            Assert.Equal("This recent entry is empty", Editor.Status(main));

            Editor.Click(main, "recent2ToolStripMenuItem");
            Restart();
            Assert.Equal(new[] { two, one }, Open.Select(a => a.TextureArchive.ArchiveFile));
            Assert.Equal(2, Tabs.TabPages.Count);

            File.Delete(one);
            Restart();
            Assert.Equal(new[] { two }, Open.Select(a => a.TextureArchive.ArchiveFile));
        }
    }
}
