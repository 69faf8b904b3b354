/*
 * Drives the main editor window end to end: each test starts it with Editor.Start, clicks its menu
 * items and raises events on its controls by name, answers its dialogs from the queued replies,
 * then checks status text, the settings file and archives read back from disk. The window lives in
 * main, and Restart closes and reopens it so values kept on close can be checked as they load
 * again. Open, Tabs, Select, Control and Item reach into the window's private state by name.
 * Select depends on main.SelectedArchive pointing at an open archive.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Microsoft.DirectX.Direct3D;
using TXD;
using Xunit;

namespace G_TXD.Tests
{
    /// <summary>
    /// xUnit runs tests of one collection one at a time, which these tests rely on since they share
    /// the editor's home folder and Application-wide state.
    /// </summary>
    [Collection("editor")]
    public class MainWindowTests : EditorTest
    {
        public override void Dispose()
        {
            // Removes the language file that AnotherLanguageIsListedChosenAndKept writes, so later
            // starts do not list it; File.Delete does not throw when the file is absent.
            File.Delete(Path.Combine(Editor.Home, "language", "testish.lng"));
            base.Dispose();
        }

        private Archive[] Open
        {
            // TextureArchives can be null while nothing is open; the empty array lets Assert.Empty
            // and Length be used in that case too.
            get { return main.TextureArchives ?? new Archive[0]; }
        }

        private Crownwood.DotNetMagic.Controls.TabControl Tabs
        {
            get { return Editor.Get<Crownwood.DotNetMagic.Controls.TabControl>(main, "archivesTabControl"); }
        }

        private void Select(int texture)
        {
            // Clearing first leaves only the given row of the shown archive selected, not added to
            // an earlier selection.
            Open[main.SelectedArchive].unselectAll();
            Open[main.SelectedArchive].ListViewControl.Items[texture].Selected = true;
            // Lets the selection-changed handlers run, so the property boxes and renderer state
            // are updated before the caller asserts on them.
            Application.DoEvents();
        }

        private T Control<T>(string name) where T : Control
        {
            return Editor.Get<T>(main, name);
        }

        private ToolStripMenuItem Item(string name)
        {
            return Editor.Get<ToolStripMenuItem>(main, name);
        }

        private void Restart()
        {
            // The tests rely on closing to keep settings, the recent list and the open archives,
            // so that the new window started next reads them back.
            main.Close();
            main = Editor.Start();
        }

        [Fact]
        public void StartWritesTheDefaultSettingsAndShowsTheLanguageTexts()
        {
            main = Editor.Start();
            Assert.True(main.Visible);
            // The settings file is read as UTF-16 (Encoding.Unicode), the encoding it is written
            // in.
            Assert.Contains("confirmDelete=true", File.ReadAllText(Editor.SettingsFile, Encoding.Unicode));
            Assert.True(Directory.Exists(Path.Combine(Editor.Home, "temp")));
            Assert.Equal("File", Item("fileToolStripMenuItem").Text);
            Assert.Equal("Reopen Last Session", Item("autoLastOpenedToolStripMenuItem").Text);
            Assert.Equal("G-TXD 1.0 ready", Editor.Status(main));
            Assert.Equal("0 textures", Editor.Get<ToolStripStatusLabel>(main, "SBCount").Text);
            // The debug menu stays hidden unless the settings hold debug=true, as the last test
            // shows.
            Assert.False(Item("debugToolStripMenuItem").Visible);
        }

        [Fact]
        public void AFailedDirect3DStartIsReportedAndTheWindowCloses()
        {
            // The stand-in device never refuses, so the window is built as it is when Direct3D
            // refused one: no device, so the constructor set no language.
            main = new frmMain(new string[0]);
            SimpleRenderer renderer = Editor.Get<SimpleRenderer>(main, "renderer");
            renderer.Dispose();
            main.language = null;
            Exception thrown = null;
            // Keeps only the first exception raised on the UI thread while the window loads, so a
            // failing load shows up in Assert.Null rather than being lost.
            System.Threading.ThreadExceptionEventHandler caught = (s, e) => thrown = thrown ?? e.Exception;
            Application.ThreadException += caught;
            try
            {
                // Showing runs the load step, which must report the failure in a message box and
                // dispose the window instead of throwing.
                main.Show();
                Application.DoEvents();
            }
            finally
            {
                // Unhooked in finally so the handler does not catch exceptions of later tests even
                // when Show throws.
                Application.ThreadException -= caught;
            }
            Assert.Null(thrown);
            Assert.Equal("DirectX Failed to initalize.\r\nUnable to start G-TXD", replies.Said.Single());
            Assert.True(main.IsDisposed);
        }

        [Fact]
        public void OptionsChosenAreKeptAcrossARestart()
        {
            main = Editor.Start();
            // Each of these options is on by default, so one click turns it off;
            // plainToolStripMenuItem is the exception and is turned on.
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
            // Choosing plain unchecks black, so the two choices are kept as exclusive in the saved
            // settings.
            Assert.False(Item("blackToolStripMenuItem").Checked);
            Assert.Equal(700, main.Width);
            // Reset restores the default window width of 870 at once, without a restart.
            Editor.Click(main, "resetToolStripMenuItem");
            Assert.Equal(870, main.Width);
        }

        [Fact]
        public void AnotherLanguageIsListedChosenAndKept()
        {
            // Key 0000 holds the File menu text and 0068 the word that follows the version in the
            // status bar, as the asserts below check; menuName is the text listed in the Language
            // menu.
            File.WriteAllText(Path.Combine(Editor.Home, "language", "testish.lng"), "menuName=Testish\r\nicon=\r\n0000=Fichier\r\n0068=prêt\r\n");
            main = Editor.Start();
            // Single also proves the new language is listed exactly once.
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
            // Points the setting at a file that does not exist; it is only read on the next start,
            // hence the restart.
            main.settings.setValue("language", "gone.lng");
            Restart();
            Assert.Contains("Your language file is missing, Please use update to download langauge files", replies.Said);
        }
    
        [Fact]
        public void OpeningByTheDialogListsTheTexturesAndRemembersTheFile()
        {
            // wall:a gives wall an alpha named wall_a; the archive lists textures in the order
            // given.
            string file = Editor.MakeArchive(dir, "one.txd", "wall:a", "road");
            main = Editor.Start();
            // The first reply answers the open dialog; the second answers it again for the
            // repeated open at 153.
            replies.Then(file).Then(file);
            Editor.Click(main, "openToolStripMenuItem");
            Assert.Equal("Archive opened", Editor.Status(main));
            Assert.Equal(new[] { "wall", "road" }, Open[0].ListViewControl.Items.Cast<ListViewItem>().Select(i => i.Text));
            Assert.Equal("2 textures", Editor.Get<ToolStripStatusLabel>(main, "SBCount").Text);
            Assert.Equal(file, Item("recent1ToolStripMenuItem").Text);
            // The stored path can end in a separator, so it is trimmed before it is compared with
            // dir.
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
            // The same archive given twice opens once, and the .bak file is not opened, so one tab
            // results.
            main = Editor.Start(one, one, Path.Combine(dir, "notes.txd.bak"));
            Assert.Single(Open);

            // The drop is raised on the tab control's protected OnDragDrop; the dropped archive is
            // added after one and becomes the selected one (index 1).
            Editor.Raise(Tabs, "OnDragDrop", new DragEventArgs(new DataObject(DataFormats.FileDrop, new[] { two }), 0, 0, 0, DragDropEffects.All, DragDropEffects.All));
            Assert.Equal(2, Open.Length);
            Assert.Equal(1, main.SelectedArchive);

            Editor.Click(main, "closeAllToolStripMenuItem");
            Assert.Empty(Open);
            Assert.Equal(0, Tabs.TabPages.Count);
            // two was opened last and sits at recent1, so one is at recent2; opening it moves one
            // to the top and two down to recent2.
            Editor.Click(main, "recent2ToolStripMenuItem");
            Assert.Equal(one, Open[0].TextureArchive.ArchiveFile);
            Assert.Equal(one, Item("recent1ToolStripMenuItem").Text);
            Assert.Equal(two, Item("recent2ToolStripMenuItem").Text);
            // Only two files have been opened, so the third entry holds nothing and the click just
            // reports it.
            Editor.Click(main, "recent3ToolStripMenuItem");
            Assert.Equal("This recent entry is empty", Editor.Status(main));

            // Reopens two so both are open for the session kept on close; they come back in the
            // order two, one.
            Editor.Click(main, "recent2ToolStripMenuItem");
            Restart();
            Assert.Equal(new[] { two, one }, Open.Select(a => a.TextureArchive.ArchiveFile));
            Assert.Equal(2, Tabs.TabPages.Count);

            // A deleted file is left out when the last session is opened again, without stopping
            // the others.
            File.Delete(one);
            Restart();
            Assert.Equal(new[] { two }, Open.Select(a => a.TextureArchive.ArchiveFile));
        }
    
        [Fact]
        public void ViewingATextureShowsItsPropertiesMipLevelsAlphaAndPans()
        {
            // Row 1 is wall, the texture with the alpha wall_a.
            main = Editor.Start(Editor.MakeArchive(dir, "one.txd", "road", "wall:a"));
            Select(1);
            Assert.Equal("wall", Control<TextBox>("textureNameTextBox").Text);
            Assert.Equal("wall_a", Control<TextBox>("alphaNameTextBox").Text);
            Assert.True(Control<CheckBox>("alphaUsedCheckbox").Checked);
            Assert.Equal("Wrap", Control<ComboBox>("wrapDropListU").Text);
            TrackBar slider = Control<TrackBar>("mipMapSlider");
            // The textures are 16 x 16, so they hold levels 16, 8, 4, 2 and 1 wide, and the slider
            // runs 0 to 4.
            Assert.Equal(4, slider.Maximum);
            Assert.Equal("Mip Map Level 0/4", Control<Label>("mipmapLabel").Text);

            slider.Value = 2;
            // Setting Value raises no Scroll event, so OnScroll is raised by hand for the label
            // and the level shown to follow.
            Editor.Raise(slider, "OnScroll", EventArgs.Empty);
            Assert.Equal("MipMap Display - Level 2/4", Control<Label>("mipmapLabel").Text);
            Editor.Click(main, "SBDisplayAlpha");
            // Reads the 16 x 16 alpha texture as ints; the two points checked are black and white,
            // so the mask is not one flat value.
            int[,] alpha = (int[,])Editor.Get<Texture>(main, "alphaTexture").LockRectangle(typeof(int), 0, LockFlags.None, 16, 16);
            Assert.Equal(Color.Black.ToArgb(), alpha[0, 0]);
            Assert.Equal(Color.White.ToArgb(), alpha[0, 15]);
            Editor.Get<SimpleRenderer>(main, "renderer").render();
            // After rendering, MipTexture holds level 2: 16 >> 2 = 4 wide.
            Assert.Equal(4, Editor.Get<Texture>(main, "MipTexture").GetLevelDescription(0).Width);

            PictureBox view = Control<PictureBox>("renderBox");
            Editor.Raise(view, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0));
            Editor.Raise(view, "OnMouseMove", new MouseEventArgs(MouseButtons.Left, 0, 190, 55, 0));
            Editor.Raise(view, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, 190, 55, 0));
            // This move comes after the button is released and with no button held, so it must
            // leave the offsets set by the drag unchanged.
            Editor.Raise(view, "OnMouseMove", new MouseEventArgs(MouseButtons.None, 0, 300, 300, 0));
            Assert.Equal(20, Editor.Get<int>(main, "xOffset"));
            Assert.Equal(5, Editor.Get<int>(main, "yOffset"));
        }

        [Fact]
        public void AOneLevelTextureViewedAfterAMipLevelIsShownAtItsOwnLevel()
        {
            string file = Editor.MakeArchive(dir, "one.txd", "road");
            TXDArchive archive = Editor.Read(file);
            // Adds flat from road's image with arguments that leave it one level, next to road
            // with its full chain.
            Assert.True(archive.addTextures(new[] { new AddingTexture("flat", Path.Combine(dir, "road.png"), "", "", 0, false) }), archive.DebugMessages);
            Assert.True(archive.saveFile());
            archive.Dispose();
            main = Editor.Start(file);
            Select(0);
            TrackBar slider = Control<TrackBar>("mipMapSlider");
            slider.Value = 1;
            Editor.Raise(slider, "OnScroll", EventArgs.Empty);
            Editor.Get<SimpleRenderer>(main, "renderer").render();
            Assert.NotNull(Editor.Get<Texture>(main, "MipTexture"));
            Select(1);
            Editor.Get<SimpleRenderer>(main, "renderer").render();
            // Choosing the one-level texture puts the slider back at 0, since it has no level 1 to
            // show.
            Assert.Equal(0, slider.Value);
            // The copy of road's level is released and not drawn again.
            Assert.Null(Editor.Get<Texture>(main, "MipTexture"));
        }

        [Fact]
        public void ASelectedTextureIndexEqualToTheTextureCountIsNotDrawn()
        {
            main = Editor.Start(Editor.MakeArchive(dir, "one.txd", "road", "wall"));
            Select(1);
            // Textures run 0 to Length - 1: an index of Length is as stale as one past it.
            typeof(frmMain).GetField("selectedTexture", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).SetValue(main, 2);
            // Record.Exception returns null when the render throws nothing.
            Assert.Null(Record.Exception(() => Editor.Get<SimpleRenderer>(main, "renderer").render()));
        }

        [Fact]
        public void EditedPropertiesAreSavedAndReadBack()
        {
            string file = Editor.MakeArchive(dir, "one.txd", "road", "wall:a");
            main = Editor.Start(file);
            Select(1);
            Control<TextBox>("textureNameTextBox").Text = "brick";
            Control<TextBox>("alphaNameTextBox").Text = "brick_a";
            Control<ComboBox>("wrapDropListU").SelectedIndex = 3;
            Control<ComboBox>("wrapDropListV").SelectedIndex = 2;
            // The list row is renamed as soon as the name box changes, before any save.
            Assert.Equal("brick", Open[0].ListViewControl.Items[1].Text);
            // 5 is the length of brick; 32 is the limit shown beside it.
            Assert.Equal("5/32", Control<Label>("textureNameCountLabel").Text);
            // The star in the tab title marks unsaved changes and is removed again by the save.
            Assert.Equal("one*", Open[0].Tab.Title);
            Select(0);
            Control<CheckBox>("alphaUsedCheckbox").Checked = true;

            Editor.Click(main, "saveToolStripMenuItem");
            Assert.Equal("Archive saved", Editor.Status(main));
            Assert.Equal("one", Open[0].Tab.Title);
            TXDTexture[] saved = Editor.Read(file).Textures;
            // The wrap lists' chosen indexes 3 and 2 are written as the wrap bytes.
            Assert.Equal(new object[] { "brick", "brick_a", (byte)3, (byte)2 }, new object[] { saved[1].TextureName, saved[1].AlphaName, saved[1].TextureWrapU, saved[1].TextureWrapV });
            Assert.True(saved[0].UsingAlpha);
            // Turning alpha on for road stores this exact number in its AlphaUsed field.
            Assert.Equal(861165636, saved[0].AlphaUsed);
        }

        [Fact]
        public void ClosingAnArchiveWithChangesAsksWhetherToSaveThem()
        {
            string one = Editor.MakeArchive(dir, "one.txd", "road");
            string two = Editor.MakeArchive(dir, "two.txd", "sky");
            // The last archive given is the one selected, so the edit goes to two's texture sky.
            main = Editor.Start(one, two);
            Select(0);
            Control<TextBox>("textureNameTextBox").Text = "cloud";
            replies.Then(DialogResult.No);
            Editor.Click(main, "closeToolStripMenuItem");
            // The question ends with the path of the archive being closed; No leaves two's file as
            // it was while still closing it.
            Assert.Equal("Save the changes to this archive?\r\n" + two, replies.Said.Single());
            Assert.Equal("sky", Editor.Read(two).Textures[0].TextureName);
            Assert.Equal(new[] { one }, Open.Select(a => a.TextureArchive.ArchiveFile));
            Assert.Equal("Archive closed", Editor.Status(main));

            // Closing two put it at the top of the recent list, so recent1 opens it again for the
            // Yes case.
            Editor.Click(main, "recent1ToolStripMenuItem");
            Select(0);
            Control<TextBox>("textureNameTextBox").Text = "cloud";
            replies.Then(DialogResult.Yes);
            Editor.Click(main, "closeToolStripMenuItem");
            Assert.Equal("cloud", Editor.Read(two).Textures[0].TextureName);
        }

        [Fact]
        public void LeavingWithSeveralChangedArchivesOffersThemAllToSave()
        {
            string one = Editor.MakeArchive(dir, "one.txd", "road");
            string two = Editor.MakeArchive(dir, "two.txd", "sky");
            main = Editor.Start(one, two);
            Select(0);
            Control<TextBox>("textureNameTextBox").Text = "cloud";
            // Switches to archive 0 so each archive gets its own unsaved rename.
            main.SelectedArchive = 0;
            Select(0);
            Control<TextBox>("textureNameTextBox").Text = "lane";
            replies.Then<SaveWindow>(w => Field<Button>(w, "allButton").PerformClick());
            Editor.Click(main, "exitToolStripMenuItem");
            // The Save window's all button saves both archives without further questions, so no
            // reply is left and no message was shown.
            Assert.Empty(replies.Waiting);
            Assert.Empty(replies.Said);
            Assert.Equal("lane", Editor.Read(one).Textures[0].TextureName);
            Assert.Equal("cloud", Editor.Read(two).Textures[0].TextureName);
            // Exiting also writes the settings, including the recent list with its two entries.
            Assert.Contains("recent=2", File.ReadAllText(Editor.SettingsFile, Encoding.Unicode));
        }

        [Fact]
        public void ClosingTheSaveWindowWithoutAChoiceSavesNothing()
        {
            string one = Editor.MakeArchive(dir, "one.txd", "road");
            string two = Editor.MakeArchive(dir, "two.txd", "sky");
            main = Editor.Start(one, two);
            // Setting the game version marks the archive changed; it is done once on each archive
            // so both need saving.
            Editor.Click(main, "gTA3ToolStripMenuItem");
            main.SelectedArchive = 0;
            Editor.Click(main, "gTA3ToolStripMenuItem");
            // Closing the Save window without pressing a button saves nothing but still lets every
            // archive close.
            replies.Then<SaveWindow>(w => w.Close());
            Editor.Click(main, "closeAllToolStripMenuItem");
            Assert.Empty(replies.Waiting);
            Assert.Empty(Open);
            Assert.Equal((int)GameTypeEnum.SA, Editor.Read(one).GameType);
            Assert.Equal((int)GameTypeEnum.SA, Editor.Read(two).GameType);
        }

        [Fact]
        public void GameVersionSetFromTheMenuAndTheStatusBarIsSaved()
        {
            string one = Editor.MakeArchive(dir, "one.txd", "road");
            main = Editor.Start(one);
            Editor.Click(main, "gTA3ToolStripMenuItem");
            Assert.Equal((int)GameTypeEnum.GTA3, Open[0].TextureArchive.GameType);
            Assert.Equal("Game version set", Editor.Status(main));
            // The status bar button sets Vice City in the same way as the menu.
            Editor.Click(main, "SBGameVice");
            string three = Path.Combine(dir, "three.txd");
            replies.Then(three);
            Editor.Click(main, "saveAsToolStripMenuItem");
            Assert.Equal((int)GameTypeEnum.GTAVC, Editor.Read(three).GameType);
            // Save As writes only the new file; one keeps the version it was made with.
            Assert.Equal((int)GameTypeEnum.SA, Editor.Read(one).GameType);
            Assert.Equal("three", Open[0].Tab.Title);
            Assert.Equal(three, Item("recent1ToolStripMenuItem").Text);

            // Putting San Andreas back marks three changed, so Save All counts one archive saved.
            Editor.Click(main, "sanAndreasToolStripMenuItem");
            Editor.Click(main, "saveAllToolStripMenuItem");
            Assert.Equal("1 archive(s) saved", Editor.Status(main));
            Assert.Equal((int)GameTypeEnum.SA, Editor.Read(three).GameType);
        }

        [Fact]
        public void TheDebugMenuShowsWhenTheSettingsAskClearsTheRecentListAndReportsNoDataFolder()
        {
            string one = Editor.MakeArchive(dir, "one.txd", "road");
            main = Editor.Start(one);
            // The debug flag is read only at start, hence the restart.
            main.settings.setValue("debug", "true");
            Restart();
            Assert.True(Item("debugToolStripMenuItem").Visible);
            Editor.Click(main, "deleteRecentFilesToolStripMenuItem");
            // Clearing the recent list must not touch the files it names; each entry becomes none,
            // in the menu and in the settings.
            Assert.True(File.Exists(one));
            Assert.Equal("none", Item("recent1ToolStripMenuItem").Text);
            Assert.Equal("none", main.settings.getValue("recent1"));

            Editor.Click(main, "gatherDataToolStripMenuItem");
            Assert.Equal("A file could not be found", Editor.Status(main));
            // Removes files.txt from the home folder in case the command wrote it, so later tests
            // start without it.
            File.Delete(Path.Combine(Editor.Home, "files.txt"));
        }
    }
}
