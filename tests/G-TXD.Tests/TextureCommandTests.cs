/*
 * Runs the editor's texture commands from their menu items against archives built in code,
 * answering file and folder dialogs and message boxes from queued replies and the Add, format and
 * Save windows through callbacks run when they show. Image and Make build the inputs: plain colour
 * images, grey ramp masks, and San Andreas archives of 16 x 16 textures. Pixels turns any texture
 * or image file into ARGB ints so Alpha and Grey can pick channels, and results are checked on the
 * status text, the list view and, after a save, the archive read again from disk. Replies are
 * consumed in order, so each test queues them in the order its command asks.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Microsoft.DirectX.Direct3D;
using TXD;
using Xunit;

namespace G_TXD.Tests
{
    /// <summary>
    /// The texture commands of the menus, each run from its menu item on archives built in code,
    /// its windows answered as a user answers them, and its result read back from the file written.
    /// </summary>
    [Collection("editor")]
    public class TextureCommandTests : EditorTest
    {
        public override void Dispose()
        {
            // addToTemplates writes into the shared home folder, so the templates are removed
            // before the base cleanup or later tests would see them.
            foreach (string template in Directory.GetFiles(Path.Combine(Editor.Home, "templates")))
                File.Delete(template);
            base.Dispose();
        }

        private Archive Shown
        {
            // Indexes TextureArchives directly, so it is used only while an archive is open.
            get { return main.TextureArchives[main.SelectedArchive]; }
        }

        private void Select(params int[] rows)
        {
            // With no rows given, this leaves nothing selected, which the last test uses.
            Shown.unselectAll();
            foreach (int row in rows)
                Shown.ListViewControl.Items[row].Selected = true;
            Application.DoEvents();
        }

        private void Click(string item)
        {
            Editor.Click(main, item);
        }

        /// <summary>
        /// A width x height image file in dir: of one colour, or as a mask a grey ramp bright to the
        /// right (downwards when down).
        /// </summary>
        private string Image(string file, int width, int height, Color colour, bool mask = false, bool down = false)
        {
            string path = Path.Combine(dir, file);
            // Creates any subfolder in the name, such as Dropped Here or Lists, before the image
            // is saved there.
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            using (Bitmap image = new Bitmap(width, height, System.Drawing.Imaging.PixelFormat.Format32bppArgb))
            {
                for (int x = 0; x < width; x++)
                    for (int y = 0; y < height; y++)
                    {
                        // The ramp divides by width - 1 and height - 1, so every image needs both
                        // at least 2; for 16 wide, x = 0 gives 0 and x = 15 gives 15 * 255 / 15 =
                        // 255.
                        int v = (down ? y * 255 / (height - 1) : x * 255 / (width - 1));
                        image.SetPixel(x, y, mask ? Color.FromArgb(v, v, v) : colour);
                    }
                // A .bmp name is saved as BMP; any other name, .PNG included, as PNG.
                image.Save(path, path.EndsWith(".bmp") ? ImageFormat.Bmp : ImageFormat.Png);
            }
            return path;
        }

        /// <summary>
        /// An archive of the newest format holding plain 16 x 16 textures compressed as asked (0
        /// 32-bit, 1 DXT1); a name ending in ":r" or ":d" gets the mask name_m, a ramp bright to
        /// the right or downwards.
        /// </summary>
        private string Make(string file, int compression, params string[] names)
        {
            TXDArchive archive = new TXDArchive(Path.Combine(dir, file), 0, (int)GameTypeEnum.SA);
            // Each name is split on ':' and a name_m.png ramp is written for every texture, but
            // only a name with a suffix gets name_m as its alpha name and true as the last
            // argument; d makes the ramp run downwards, any other suffix to the right.
            Assert.True(archive.addTextures(names.Select(n => n.Split(':')).Select(n => new AddingTexture(n[0], Image(n[0] + ".png", 16, 16, Color.FromArgb(40, 120, 200)),
                n.Length > 1 ? n[0] + "_m" : "", Image(n[0] + "_m.png", 16, 16, Color.Empty, true, n.Length > 1 && n[1] == "d"), compression, n.Length > 1)).ToArray()));
            Assert.True(archive.saveFile());
            archive.Dispose();
            return archive.ArchiveFile;
        }

        /// <summary>
        /// Level 0 of a texture as ARGB pixels, row after row.
        /// </summary>
        private static int[] Pixels(Texture texture)
        {
            SurfaceDescription level = texture.GetLevelDescription(0);
            // Copying level 0 into a one-level managed A8R8G8B8 texture with no filter lets
            // compressed and 32-bit textures alike be read as ARGB ints.
            Texture plain = new Texture(null, level.Width, level.Height, 1, Usage.None, Format.A8R8G8B8, Pool.Managed);
            SurfaceLoader.FromSurface(plain.GetSurfaceLevel(0), texture.GetSurfaceLevel(0), Filter.None, 0);
            // Rows follow each other, so for 16 x 16 index 15 is the top right, 240 the bottom
            // left and 255 the bottom right.
            return (int[])plain.LockRectangle(typeof(int), 0, LockFlags.None);
        }

        private static int[] Pixels(string imageFile)
        {
            return Pixels(TextureLoader.FromFile(null, imageFile));
        }

        private static int Alpha(int pixel)
        {
            return (pixel >> 24) & 0xFF;
        }

        private static int Grey(int pixel)
        {
            // Takes the green byte; in a grey pixel red, green and blue are equal, so one channel
            // gives the level.
            return (pixel >> 8) & 0xFF;
        }

        private TXDTexture Saved(string file, string name)
        {
            // Reads the archive from disk again; Single throws when the name is missing or held
            // twice.
            return Editor.Read(file).Textures.Single(t => t.TextureName == name);
        }

        /// <summary>
        /// Answers the Add window: each file added through its list's menu, then the rows set as set
        /// asks and Add pressed (Cancel when no row came).
        /// </summary>
        private void AddWindow(Action<AddTextureWindow, ListView> set, params string[] files)
        {
            replies.Then<AddTextureWindow>(f =>
            {
                foreach (string file in files)
                    Field<ToolStripMenuItem>(f, "addToolStripMenuItem").PerformClick();
                ListView rows = Field<ListView>(f, "texturesListView");
                if (rows.Items.Count > 0)
                {
                    // Clearing first makes selecting row 0 a real change even when it was already
                    // selected, so its selection handlers run before set.
                    Row(rows, -1);
                    Row(rows, 0);
                    set(f, rows);
                }
                // Add is pressed only while rows remain, which set can change; with none left,
                // Cancel closes the window.
                Field<Button>(f, rows.Items.Count > 0 ? "addButton" : "cancelButton").PerformClick();
            });
            foreach (string file in files)
                replies.Then(file);
        }

        private void Row(ListView rows, int row)
        {
            foreach (ListViewItem item in rows.Items)
                item.Selected = item.Index == row;
        }

        /// <summary>
        /// Answers the folder dialog with folder and the format window with its button for format.
        /// </summary>
        private void FolderAndFormat(string folder, string format)
        {
            // The folder dialog's path is set beforehand and the empty reply just answers the
            // dialog; the format window is then answered by ticking the rb radio button of that
            // format and pressing go.
            main.folderBrowserDialog1.SelectedPath = Directory.CreateDirectory(folder).FullName;
            replies.Then("").Then<Form>(f =>
            {
                Field<RadioButton>(f, "rb" + format).Checked = true;
                Field<Button>(f, "goButton").PerformClick();
            });
        }

        [Fact]
        public void TheAddWindowAddsEachCompressionAndMipLevelsWithTheAlphaFileAndSkipsNamesThere()
        {
            string file = Editor.MakeArchive(dir, "one.txd", "wall:a");
            // wall is already in the archive, so of the four files given wall.png is skipped as a
            // name the archive holds.
            main = Editor.Start(file);
            Image("brick.png", 16, 16, Color.Red);
            // brick_a.png lies beside brick.png, so it is taken as brick's alpha: a ramp bright
            // downwards.
            Image("brick_a.png", 16, 16, Color.Empty, true, true);
            AddWindow((window, rows) =>
            {
                // Row 0 is brick with 4 levels; row 1 is stone, set to 32 bit with 3 levels; grass
                // in row 2 keeps the window's defaults.
                Row(rows, 0);
                Field<TextBox>(window, "mipTextBox").Text = "4";
                Row(rows, 1);
                Field<RadioButton>(window, "rb32Bit").Checked = true;
                Field<TextBox>(window, "mipTextBox").Text = "3";
            }, Path.Combine(dir, "brick.png"), Image("stone.png", 32, 16, Color.Green), Path.Combine(dir, "wall.png"), Image("grass.png", 16, 16, Color.Blue));
            Click("addToolStripMenuItem");
            Click("saveToolStripMenuItem");

            TXDTexture[] saved = Editor.Read(file).Textures;
            Assert.Equal(new[] { "wall", "brick", "stone", "grass" }, saved.Select(t => t.TextureName));
            // The archive gives brick DXT3, stone X8R8G8B8 and grass DXT1.
            Assert.Equal(new[] { "Dxt3", "X8R8G8B8", "Dxt1" }, saved.Skip(1).Select(t => t.TextureFormat.ToString()));
            Assert.Equal(new[] { 4, 3, 1 }, saved.Skip(1).Select(t => (int)t.MipMaps));
            Assert.Equal("brick_a", saved[1].AlphaName);
            int[] brick = Pixels(saved[1].TextureImage);
            // brick's top-left pixel has alpha 0 and its bottom-right alpha 255 from the downward
            // ramp, with red kept at 255.
            Assert.Equal(new[] { 0, 255, 255 }, new[] { Alpha(brick[0]), Alpha(brick[255]), (brick[255] >> 16) & 0xFF });
            Assert.Equal(32, saved[2].Width);
        }

        [Fact]
        public void RemoveInTheAddWindowEmptiesTheListAndThenDoesNothing()
        {
            main = Editor.Start(Editor.MakeArchive(dir, "one.txd", "wall"));
            AddWindow((window, rows) =>
            {
                Field<ToolStripMenuItem>(window, "removeToolStripMenuItem").PerformClick();
                Assert.Empty(rows.Items);
                // A second Remove on the empty list must do nothing; no rows being left, the
                // window closes with Cancel and nothing is added.
                Field<ToolStripMenuItem>(window, "removeToolStripMenuItem").PerformClick();
            }, Image("moss.png", 16, 16, Color.Cyan));
            Click("addToolStripMenuItem");
            Assert.Equal(new[] { "wall" }, Shown.TextureArchive.Textures.Select(t => t.TextureName));
            Assert.Equal(Say("0169"), Editor.Status(main));
        }

        [Fact]
        public void ImagesDroppedFromAFolderWithCapitalsAreAddedThroughTheAddWindow()
        {
            main = Editor.Start(Editor.MakeArchive(dir, "one.txd", "wall"));
            // The folder holds a space and the extension is in capitals; the texture is named
            // Leaf, without the extension.
            string leaf = Image(Path.Combine("Dropped Here", "Leaf.PNG"), 16, 16, Color.Yellow);
            AddWindow((window, rows) => { });
            Editor.Raise(Shown.ListViewControl, "OnDragDrop", new DragEventArgs(new DataObject(DataFormats.FileDrop, new[] { leaf }), 0, 0, 0, DragDropEffects.All, DragDropEffects.All));
            Assert.Equal(new[] { "wall", "Leaf" }, Shown.TextureArchive.Textures.Select(t => t.TextureName));
            Assert.Equal(Color.Yellow.ToArgb(), Pixels(Shown.TextureArchive.Textures[1].TextureImage)[0]);
        }

        [Fact]
        public void BuilderListsAreAddedFromTheMenuAndByDropAndOtherTextIsIgnored()
        {
            main = Editor.Start(Editor.MakeArchive(dir, "one.txd", "wall"));
            string list = Path.Combine(dir, "list.txt");
            // A builder list: the [TXDList] header, a count and a path per image.
            File.WriteAllText(list, "[TXDList]\r\ncount=1\r\npath=" + Image("moss.png", 16, 16, Color.Cyan) + "\r\n");
            // The list file is asked for first, and the Add window comes after it.
            replies.Then(list);
            AddWindow((window, rows) => { });
            Click("steveMTXDListToolStripMenuItem");

            string dropped = Path.Combine(dir, "Lists", "Bark.TXT");
            File.WriteAllText(Path.Combine(dir, "notes.txt"), "moss.png\r\n");
            // The Image call in the argument runs first and creates the Lists folder, so the list
            // can then be written there.
            File.WriteAllText(dropped, "[TXDList]\r\ncount=1\r\npath=" + Image(Path.Combine("Lists", "Bark.png"), 16, 16, Color.Brown) + "\r\n");
            AddWindow((window, rows) => { });
            // notes.txt lacks the list header and is skipped; only Bark.TXT, its extension in
            // capitals, is read.
            Editor.Raise(Shown.ListViewControl, "OnDragDrop", new DragEventArgs(new DataObject(DataFormats.FileDrop, new[] { Path.Combine(dir, "notes.txt"), dropped }), 0, 0, 0, DragDropEffects.All, DragDropEffects.All));
            Assert.Equal(new[] { "wall", "moss", "Bark" }, Shown.TextureArchive.Textures.Select(t => t.TextureName));
            // No reply is left over, so the skipped text file asked for nothing.
            Assert.Empty(replies.Waiting);
        }

        [Fact]
        public void TemplatesKeepEachTexturesOwnAlphaAndAreAddedFromTheTemplatesFolder()
        {
            // two holds road compressed as DXT1; one holds 32-bit wall and sun with masks and sky
            // without.
            string two = Make("two.txd", 1, "road");
            main = Editor.Start(Make("one.txd", 0, "wall:r", "sun:d", "sky"), two);
            main.SelectedArchive = 0;
            Select(0, 1);
            Click("addToTemplatesToolStripMenuItem");
            Assert.Equal("2 " + Say("0272"), Editor.Status(main));
            int[] wallMask = Pixels(Path.Combine(Editor.Home, "templates", "wall_m.bmp"));
            int[] sunMask = Pixels(Path.Combine(Editor.Home, "templates", "sun_m.bmp"));
            // wall's mask ramps to the right (index 0 dark, 15 bright); sun's ramps downwards, so
            // 15, top right, is dark and 240, bottom left, is bright.
            Assert.True(Grey(wallMask[0]) < 40 && Grey(wallMask[15]) > 215 && Grey(sunMask[15]) < 40 && Grey(sunMask[240]) > 215);

            main.SelectedArchive = 1;
            // The Add window is answered with just the template's file name, since the command
            // takes it from the templates folder.
            AddWindow((window, rows) => { }, "sun.bmp");
            Click("addFromTemplatesToolStripMenuItem");
            Click("saveToolStripMenuItem");
            TXDTexture sun = Saved(two, "sun");
            Assert.Equal(new object[] { "sun_m", true, 2 }, new object[] { sun.AlphaName, sun.UsingAlpha, Editor.Read(two).Textures.Length });
            // The added sun keeps its own downward alpha, not wall's.
            Assert.True(Alpha(Pixels(sun.TextureImage)[15]) < 40 && Alpha(Pixels(sun.TextureImage)[240]) > 215);
        }

        [Fact]
        public void TexturesAlphasAndBothAreExtractedInEachFormat()
        {
            main = Editor.Start(Make("one.txd", 0, "wall:r", "sun:d", "sky"));
            string[] formats = { "BMP", "JPG", "TGA", "PNG", "DDS" };
            string[] commands = { "textureToolStripMenuItem", "alphaToolStripMenuItem", "textureAlphaToolStripMenuItem" };
            foreach (string command in commands)
                foreach (string format in formats)
                {
                    // The folder is the command's first letter plus the format; texture and
                    // textureAlpha both start with t and share a folder, where the second writes
                    // the same texture names again plus the masks, so the exact listing still
                    // holds.
                    string folder = Path.Combine(dir, command[0] + format);
                    Select(0, 1, 2);
                    FolderAndFormat(folder, format);
                    Click(command);
                    // The alpha command writes no textures, the texture command no masks, and sky
                    // has no mask, so only wall_m and sun_m appear.
                    string[] expected = (command[0] == 'a' ? new string[0] : new[] { "wall", "sun", "sky" }).Concat(command == commands[0] ? new string[0] : new[] { "wall_m", "sun_m" }).Select(n => n + "." + format.ToLower()).ToArray();
                    Assert.Equal(expected.OrderBy(n => n), Directory.GetFiles(folder).Select(Path.GetFileName).OrderBy(n => n));
                    if (command == commands[0])
                        continue;
                    int[] wall = Pixels(Path.Combine(folder, "wall_m." + format.ToLower()));
                    int[] sun = Pixels(Path.Combine(folder, "sun_m." + format.ToLower()));
                    // Thresholds, not exact levels, leave room for lossy formats such as JPG.
                    Assert.True(Grey(wall[0]) < 40 && Grey(wall[15]) > 215 && Grey(sun[0]) < 40 && Grey(sun[240]) > 215, command + format);
                }
            // The last format used is kept as its place in the format window: BMP 0, JPG 1, TGA 2,
            // PNG 3, DDS 4.
            Assert.Equal("4", main.settings.getValue("lastFormat"));
            Assert.Empty(replies.Waiting);
        }

        [Fact]
        public void OneTextureAndItsAlphaAreSavedAsTheFilesNamed()
        {
            main = Editor.Start(Editor.MakeArchive(dir, "one.txd", "road", "wall:a"));
            Select(1);
            // The first reply names the texture file, the second the alpha file; each extension
            // picks its format.
            replies.Then(Path.Combine(dir, "brick.png")).Then(Path.Combine(dir, "brick_mask.tga"));
            Click("textureToolStripMenuItem");
            Assert.Equal("1 " + Say("0185"), Editor.Status(main));
            Click("alphaToolStripMenuItem");
            Assert.Equal(Pixels(Shown.TextureArchive.Textures[1].TextureImage), Pixels(Path.Combine(dir, "brick.png")));
            int[] mask = Pixels(Path.Combine(dir, "brick_mask.tga"));
            // wall's alpha is written as an opaque grey mask, dark at index 0 and near white at
            // 15.
            Assert.True(Grey(mask[0]) == 0 && Grey(mask[15]) > 250 && Alpha(mask[0]) == 255);
            // The folder of the last extract is remembered, possibly with a trailing slash.
            Assert.Equal(dir, main.settings.getValue("lastExtractPath").TrimEnd('/'));
        }

        [Fact]
        public void QuickExtractAsksForAFolderOnceThenWritesTexturesAlphasAndBothThere()
        {
            main = Editor.Start(Editor.MakeArchive(dir, "one.txd", "road", "wall:a"));
            Select(1);
            main.folderBrowserDialog1.SelectedPath = Directory.CreateDirectory(Path.Combine(dir, "quick")).FullName;
            // The first quick extract shows a message, answered OK, then the folder dialog, whose
            // path is set beforehand; later quick extracts ask nothing.
            replies.Then(DialogResult.OK).Then("");
            Click("textureToolStripMenuItem1");
            Assert.Equal(new[] { Say("0095") }, replies.Said);
            main.settings.setValue("lastFormat", "3");
            Click("alphaToolStripMenuItem1");
            // The texture went out as BMP with the starting format, then the alpha as PNG after
            // lastFormat was set to 3.
            Assert.Equal(new[] { "wall.bmp", "wall_a.png" }, Directory.GetFiles(Path.Combine(dir, "quick")).Select(Path.GetFileName).OrderBy(n => n));
            main.settings.setValue("lastFormat", "2");
            Select(0, 1);
            Click("textureAlphaToolStripMenuItem1");
            // With format 2 (TGA), both road and wall's texture and alpha are written; road has no
            // alpha, so no road mask appears.
            Assert.Equal(new[] { "road.tga", "wall.bmp", "wall.tga", "wall_a.png", "wall_a.tga" }, Directory.GetFiles(Path.Combine(dir, "quick")).Select(Path.GetFileName).OrderBy(n => n));
            Assert.Equal(Say("0185"), Editor.Status(main));
            Assert.True(Grey(Pixels(Path.Combine(dir, "quick", "wall_a.tga"))[15]) > 250);
        }

        [Fact]
        public void ExtractAllWritesEveryTextureAndAlpha()
        {
            main = Editor.Start(Editor.MakeArchive(dir, "one.txd", "road", "wall:a", "sky"));
            // The selection is ignored: every texture and wall's alpha are written.
            Select(1);
            FolderAndFormat(Path.Combine(dir, "all"), "PNG");
            Click("extractAllToolStripMenuItem");
            Assert.Equal(new[] { "road.png", "sky.png", "wall.png", "wall_a.png" }, Directory.GetFiles(Path.Combine(dir, "all")).Select(Path.GetFileName).OrderBy(n => n));
        }

        [Fact]
        public void DeleteAsksFirstUnlessConfirmationIsOff()
        {
            string file = Editor.MakeArchive(dir, "one.txd", "road", "wall:a", "sky");
            main = Editor.Start(file);
            Select(0, 2);
            // The first confirmation is answered No, which leaves all rows; the second Yes deletes
            // rows 0 and 2.
            replies.Then(DialogResult.No).Then(DialogResult.Yes);
            Click("deleteToolStripMenuItem");
            Assert.Equal(Say("0094"), Editor.Status(main));
            Assert.Equal(3, Shown.ListViewControl.Items.Count);
            Click("deleteToolStripMenuItem");
            Assert.Equal(new[] { "wall" }, Shown.ListViewControl.Items.Cast<ListViewItem>().Select(i => i.Text));
            // Turning confirmation off makes the next delete ask nothing, so the count of messages
            // stays 2.
            Click("confirmFileDeleteToolStripMenuItem");
            Select(0);
            Click("deleteToolStripMenuItem");
            Assert.Equal(2, replies.Said.Count);
            Assert.Empty(Shown.TextureArchive.Textures);
            Click("saveToolStripMenuItem");
            // The emptied archive can be saved and read back with no textures.
            Assert.Empty(Editor.Read(file).Textures);
        }

        [Fact]
        public void SelectedTexturesAreCopiedToAnotherOpenArchiveExceptNamesItHolds()
        {
            string two = Make("two.txd", 1, "wall");
            main = Editor.Start(Editor.MakeArchive(dir, "one.txd", "road", "wall:a", "sky"), two);
            main.SelectedArchive = 0;
            Select(0, 1);
            // Opening the Commands menu fills Copy To with the other open archives only, so one
            // entry, two.
            Click("commandsToolStripMenuItem");
            ToolStripItem target = Field<ToolStripMenuItem>(main, "copyToToolStripMenuItem").DropDownItems.Cast<ToolStripItem>().Single();
            Assert.Equal("two", target.Text);
            target.PerformClick();
            main.SelectedArchive = 1;
            Assert.Equal("two*", Shown.Tab.Title);
            Click("saveToolStripMenuItem");
            // wall is skipped because two holds it; road is added after it, and two's own DXT1
            // wall is kept.
            Assert.Equal(new[] { "wall", "road" }, Editor.Read(two).Textures.Select(t => t.TextureName));
            Assert.Equal(Format.Dxt1, Saved(two, "wall").TextureFormat);
            Assert.Equal(Pixels(main.TextureArchives[0].TextureArchive.Textures[0].TextureImage), Pixels(Saved(two, "road").TextureImage));
        }

        [Fact]
        public void CompressAllCompressesEveryTextureOnlyWhenConfirmed()
        {
            string file = Editor.MakeArchive(dir, "one.txd", "road", "wall:a");
            main = Editor.Start(file);
            // The first confirmation is declined and only reported; the second compresses the
            // archive.
            replies.Then(DialogResult.No).Then(DialogResult.Yes);
            Click("compressAllTexturesToolStripMenuItem");
            Assert.Equal(Say("0285"), Editor.Status(main));
            Click("compressAllTexturesToolStripMenuItem");
            Click("saveToolStripMenuItem");
            // road, without alpha, becomes DXT1 and wall, with alpha, DXT3.
            Assert.Equal(new[] { "Dxt1", "Dxt3" }, Editor.Read(file).Textures.Select(t => t.TextureFormat.ToString()));
            Assert.Equal("16bit", Shown.ListViewControl.Items[1].SubItems[1].Text);
        }

        [Fact]
        public void TextureColoursAndAlphaAreInverted()
        {
            string file = Editor.MakeArchive(dir, "one.txd", "road", "wall:a");
            main = Editor.Start(file);
            // The pixels are read before any change, to compare with the saved result.
            int[] road = Pixels(Shown.TextureArchive.Textures[0].TextureImage);
            int[] wall = Pixels(Shown.TextureArchive.Textures[1].TextureImage);
            Select(0);
            Click("textureToolStripMenuItem2");
            Select(1);
            Click("alphaToolStripMenuItem2");
            Click("saveToolStripMenuItem");
            // Inverting the texture flips the red, green and blue bits and keeps alpha; inverting
            // the alpha flips only the alpha byte.
            Assert.Equal(road.Select(p => p ^ 0x00FFFFFF), Pixels(Saved(file, "road").TextureImage));
            Assert.Equal(wall.Select(p => p ^ unchecked((int)0xFF000000)), Pixels(Saved(file, "wall").TextureImage));
        }

        [Fact]
        public void TexturesAreFlippedHorizontallyAndVertically()
        {
            string file = Editor.MakeArchive(dir, "one.txd", "road", "wall:a");
            main = Editor.Start(file);
            Select(1);
            Click("flipHorizontallyToolStripMenuItem");
            Select(0);
            Click("flipVerticallyToolStripMenuItem");
            // The status counts the textures flipped by the last command alone.
            Assert.Equal("1 " + Say("0345"), Editor.Status(main));
            Click("saveToolStripMenuItem");
            int[] wall = Pixels(Saved(file, "wall").TextureImage);
            int[] road = Pixels(Saved(file, "road").TextureImage);
            // wall's alpha ran from 0 at the left to 255 at the right; flipped horizontally, the
            // two ends swap.
            Assert.Equal(new[] { 255, 0 }, new[] { Alpha(wall[0]), Alpha(wall[15]) });
            // road's top-left and bottom-left pixels swap after the vertical flip.
            Assert.Equal(new[] { 240, 0 }, new[] { Grey(road[0]), Grey(road[240]) });
        }

        [Fact]
        public void AnAlphaMaskOfTheTexturesSizeIsAddedAndAnotherSizeRefused()
        {
            string file = Make("one.txd", 0, "leaf", "bark");
            main = Editor.Start(file);
            string small = Image("small_m.png", 8, 8, Color.Empty, true);
            // The first file, a 16 x 16 ramp that Make wrote, answers for leaf; the 8 x 8 mask
            // answers for bark and is refused for its size.
            replies.Then(Path.Combine(dir, "bark_m.png")).Then(small);
            Select(0, 1);
            Click("addAlphaToolStripMenuItem");
            Assert.Equal("1 " + Say("0280") + ", 1 " + Say("0281"), Editor.Status(main));
            Click("saveToolStripMenuItem");
            TXDTexture leaf = Saved(file, "leaf");
            // The alpha added is named after the texture, leaf_a, not after the mask file.
            Assert.Equal(new object[] { true, "leaf_a", false }, new object[] { leaf.UsingAlpha, leaf.AlphaName, Saved(file, "bark").UsingAlpha });
            int[] pixels = Pixels(leaf.TextureImage);
            Assert.Equal(new[] { 0, 255 }, new[] { Alpha(pixels[0]), Alpha(pixels[255]) });
        }

        [Fact]
        public void TexturesAndAlphasAreEditedInTheImageEditorSetForThem()
        {
            string file = Editor.MakeArchive(dir, "one.txd", "road", "wall:a", "sky");
            main = Editor.Start(file);
            string script = Path.Combine(dir, "editor.sh");
            // The script copies edited.bmp over the file it is given and logs that file's path, so
            // the log shows which temporary files were edited.
            File.WriteAllText(script, "#!/bin/sh\ncp '" + dir + "/edited.bmp' \"$1\"\necho \"$1\" >> '" + dir + "/edited'\n");
            // Makes the script executable so it can be started as the image editor.
            Syscall("chmod", "+x " + script);
            replies.Then(script);
            Click("setImageEditorToolStripMenuItem");
            Assert.Equal(script, main.settings.getValue("imageEditor"));

            // As image editors write a bitmap with alpha: 32 bits, colours given by masks.
            WriteMaskedBitmap(Path.Combine(dir, "edited.bmp"), 16, 16, (x, y) => unchecked((int)0xFF10E040));
            // Each texture edited shows an OK box; the replies wait for the first and then the
            // second edit to land before answering.
            replies.Then(Edited(1)).Then(Edited(2));
            Select(0, 2);
            Click("textureToolStripMenuItem6");
            Assert.Equal(Say("0206"), Editor.Status(main));
            WriteMaskedBitmap(Path.Combine(dir, "edited.bmp"), 16, 16, (x, y) => y < 8 ? -1 : unchecked((int)0xFF000000));
            replies.Then(Edited(3));
            Select(1);
            Click("alphaToolStripMenuItem6");
            Click("saveToolStripMenuItem");
            // The two textures went to edit_temp_0 and edit_temp_1; the later alpha edit used
            // edit_temp_0 again.
            Assert.Equal(new[] { "edit_temp_0.bmp", "edit_temp_1.bmp", "edit_temp_0.bmp" }, File.ReadAllLines(Path.Combine(dir, "edited")).Select(Path.GetFileName));
            // Pixel 100 is row 6, column 4; its red, green and blue must come from the edited
            // bitmap.
            Assert.All(new[] { "road", "sky" }, name => Assert.Equal(0x10E040, Pixels(Saved(file, name).TextureImage)[100] & 0xFFFFFF));
            int[] wall = Pixels(Saved(file, "wall").TextureImage);
            // The top half was written white and the bottom black, so the alpha is 255 at index 0
            // and 0 at 255.
            Assert.Equal(new[] { 255, 0 }, new[] { Alpha(wall[0]), Alpha(wall[255]) });
        }

        /// <summary>
        /// The editor's OK box, answered once the editor has written its count-th bitmap.
        /// </summary>
        private Action<Form> Edited(int count)
        {
            return f =>
            {
                string log = Path.Combine(dir, "edited");
                // Polls up to 100 times 50 ms, about five seconds, then answers OK even if the log
                // is still short.
                for (int i = 0; i < 100 && (!File.Exists(log) || File.ReadAllLines(log).Length < count); i++)
                    Thread.Sleep(50);
                f.DialogResult = DialogResult.OK;
            };
        }

        private static void Syscall(string program, string arguments)
        {
            System.Diagnostics.Process.Start(program, arguments).WaitForExit();
        }

        private static void WriteMaskedBitmap(string file, int width, int height, Func<int, int, int> pixel)
        {
            using (BinaryWriter bw = new BinaryWriter(File.Create(file)))
            {
                // The BMP file header: the signature written as 0x4D42 is the bytes B M in
                // little-endian order, then file size, a reserved zero and the pixel offset of
                // 138.
                bw.Write((short)0x4D42);
                // 14 bytes of file header plus the 124-byte BITMAPV5HEADER make 138; for 16 x 16
                // the file is 138 + 1024 = 1162 bytes.
                bw.Write(138 + width * height * 4);
                bw.Write(0);
                bw.Write(138);
                bw.Write(124);
                bw.Write(width);
                // A positive height makes the rows run from the bottom up, which is why the loop
                // below writes the last row first.
                bw.Write(height);
                bw.Write((short)1);
                bw.Write((short)32);
                // Compression 3 (BI_BITFIELDS) tells the reader to take the channels from the
                // masks below.
                bw.Write(3);
                bw.Write(width * height * 4);
                // Resolution, colours used and colours important, all zero.
                bw.Write(new byte[16]);
                // Red, green, blue and alpha masks, so each int written reads as ARGB with its
                // alpha kept.
                foreach (uint mask in new uint[] { 0xFF0000, 0xFF00, 0xFF, 0xFF000000 })
                    bw.Write(mask);
                // The remaining 68 bytes of the V5 header (colour space, gamma and profile fields)
                // are left zero.
                bw.Write(new byte[68]);
                for (int y = height - 1; y >= 0; y--)
                    for (int x = 0; x < width; x++)
                        bw.Write(pixel(x, y));
            }
        }

        [Fact]
        public void CommandsReportWhenNoArchiveIsOpenOrNoTextureSelected()
        {
            main = Editor.Start();
            string[] commands = { "addToolStripMenuItem", "textureToolStripMenuItem", "textureAlphaToolStripMenuItem", "extractAllToolStripMenuItem", "deleteToolStripMenuItem",
                "addToTemplatesToolStripMenuItem", "textureToolStripMenuItem6", "alphaToolStripMenuItem6", "textureToolStripMenuItem2", "alphaToolStripMenuItem2",
                "flipHorizontallyToolStripMenuItem", "addAlphaToolStripMenuItem", "compressAllTexturesToolStripMenuItem", "steveMTXDListToolStripMenuItem" };
            foreach (string command in commands)
            {
                // The status is cleared before each command, so the check sees this command's own
                // report.
                Field<ToolStripStatusLabel>(main, "SBMain").Text = "";
                Click(command);
                Assert.Equal(Say("0072"), Editor.Status(main));
            }
            Field<ToolStripStatusLabel>(main, "SBMain").Text = "";
            // Dropping an image on the tab bar with no archive open is reported the same way.
            Editor.Raise(Field<Control>(main, "archivesTabControl"), "OnDragDrop", new DragEventArgs(new DataObject(DataFormats.FileDrop, new[] { Image("leaf.png", 16, 16, Color.Yellow) }), 0, 0, 0, DragDropEffects.All, DragDropEffects.All));
            Assert.Equal(Say("0072"), Editor.Status(main));
            main.Close();
            string file = Editor.MakeArchive(dir, "one.txd", "road", "wall:a");
            main = Editor.Start(file);
            Select();
            // The eleven commands from textureToolStripMenuItem to addAlphaToolStripMenuItem need
            // a selected texture; add, compress all and the builder list work on the whole archive
            // and are left out.
            foreach (string command in commands.Skip(1).Take(11))
            {
                Field<ToolStripStatusLabel>(main, "SBMain").Text = "";
                Click(command);
                Assert.Equal(Say("0118"), Editor.Status(main));
            }
            // No command showed a message, and the tab title has no star, so nothing was changed.
            Assert.Empty(replies.Said);
            Assert.Equal("one", Shown.Tab.Title);
        }
    }
}
