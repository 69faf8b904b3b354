/*
 * Drives frmMain through its menu items. Modal windows are answered by the Replies queue, so each
 * test queues its answers before the click that opens the window. Modeless windows are found in
 * Application.OpenForms and worked directly. Results are checked by reading the archive back from
 * disk with Editor.Read, by comparing the status bar with language values through Say, and by
 * reading private controls through Field.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using G_TXD.Dialogs;
using TXD;
using Xunit;

namespace G_TXD.Tests
{
    /// <summary>
    /// The dialogs frmMain opens, each reached from its menu item, answered as a user would answer
    /// it: its controls set, then a button pressed.
    /// </summary>
    [Collection("editor")]
    public class DialogTests : EditorTest
    {
        /// <summary>
        /// Field looks the button up by field name, also on base classes, and PerformClick runs its
        /// Click handlers as a user's click does.
        /// </summary>
        private static void Press(Form window, string button)
        {
            Field<Button>(window, button).PerformClick();
        }

        /// <summary>
        /// Lists archives in a converter or merge window as its Add button does, then clicks the
        /// first, which updates the buttons.
        /// </summary>
        private static void List(Form window, params string[] files)
        {
            ListBox list = Field<ListBox>(window, "filesListBox");
            list.Items.AddRange(files);
            list.SelectedIndex = 0;
        }

        /// <summary>
        /// Selects the given rows of the current archive's list view. DoEvents lets the selection
        /// handlers run before the next menu click reads the selection.
        /// </summary>
        private void Select(params int[] textures)
        {
            foreach (int texture in textures)
                main.TextureArchives[main.SelectedArchive].ListViewControl.Items[texture].Selected = true;
            Application.DoEvents();
        }

        /// <summary>
        /// The click returns without a modal loop, so the window is taken from OpenForms; Single
        /// throws if none or more than one of type T is open.
        /// </summary>
        private T Modeless<T>(string item) where T : Form
        {
            Editor.Click(main, item);
            return Application.OpenForms.OfType<T>().Single();
        }

        /// <summary>
        /// Writes a 16 x 16 PNG of one colour into the test's folder, the same size as the textures
        /// MakeArchive writes.
        /// </summary>
        private string Image(string name, Color colour)
        {
            string file = Path.Combine(dir, name + ".png");
            using (Bitmap image = new Bitmap(16, 16, PixelFormat.Format32bppArgb))
            {
                using (Graphics g = Graphics.FromImage(image))
                    g.Clear(colour);
                image.Save(file, ImageFormat.Png);
            }
            return file;
        }

        /// <summary>
        /// The pixel at (x, 8) of a texture of the archive as it is on disk.
        /// </summary>
        private Color Pixel(string archive, int texture, int x)
        {
            // Each call overwrites the same pixel.png, extracted from a freshly loaded archive, so
            // it shows only what was saved.
            string png = Path.Combine(dir, "pixel.png");
            Assert.True(Editor.Read(archive).extractTexture(texture, png, Microsoft.DirectX.Direct3D.ImageFileFormat.Png));
            using (Bitmap image = new Bitmap(png))
                return image.GetPixel(x, 8);
        }

        [Fact]
        public void NewArchiveIsWrittenInTheChosenVersionAndCancelWritesNothing()
        {
            main = Editor.Start();
            string file = Path.Combine(dir, "new.txd");
            // The first reply is the path typed into the file dialog; the second picks version 1
            // in the format window and confirms.
            replies.Then(file).Then<FormatWindow>(w => { Field<RadioButton>(w, "rbVersion1").Checked = true; Press(w, "goButton"); });
            Editor.Click(main, "newToolStripMenuItem");
            // 268697599 is the game type this test expects from version 1.
            Assert.Equal(268697599, Editor.Read(file).GameType);
            Assert.Single(main.TextureArchives);
            Assert.Equal(Say("0052"), Editor.Status(main));

            string cancelled = Path.Combine(dir, "cancelled.txd");
            // The path is accepted but the format window is cancelled, so no file may appear.
            replies.Then(cancelled).Then<FormatWindow>(w => Press(w, "cancelButton"));
            Editor.Click(main, "newToolStripMenuItem");
            Assert.False(File.Exists(cancelled));
            Assert.Equal(Say("0053"), Editor.Status(main));
        }

        [Fact]
        public void ReplaceAsksForEachSelectedTextureAndKeepsTheOwnAlphaWhenAsked()
        {
            string file = Editor.MakeArchive(dir, "one.txd", "wall:a", "road:a", "sky");
            string blue = Image("blue", Color.Blue);
            // A grey of 60 used as alpha. DXT3 stores 4-bit alpha, in steps of 17, so 60 lands on
            // 51 or 68, which is why the range below is 50 to 70.
            string mask = Image("mask", Color.FromArgb(255, 60, 60, 60));
            main = Editor.Start(file);
            // Replace asks once for each selected texture, so three replies are queued in
            // selection order, and the third cancels, which leaves sky untouched.
            Select(0, 1, 2);
            string secondShowing = null;
            replies.Then<ReplaceWindow>(w =>
            {
                Field<TextBox>(w, "textureFileTextBox").Text = blue;
                Field<RadioButton>(w, "rbAlphaFile").Checked = true;
                Field<TextBox>(w, "alphaFileTextBox").Text = mask;
                Field<CheckBox>(w, "alphaUsedCheckBox").Checked = true;
                Field<RadioButton>(w, "rbDXT3").Checked = true;
                Press(w, "goButton");
            });
            replies.Then<ReplaceWindow>(w =>
            {
                // Records what the second window starts with; the expected "" shows the first
                // answer's path is not carried over.
                secondShowing = w.TextureFile;
                Field<TextBox>(w, "textureFileTextBox").Text = blue;
                Field<RadioButton>(w, "rbOriginalAlpha").Checked = true;
                Field<RadioButton>(w, "rb32Bit").Checked = true;
                Press(w, "goButton");
            });
            replies.Then<ReplaceWindow>(w => Press(w, "cancelButton"));
            Editor.Click(main, "replaceToolStripMenuItem");
            // Saving is needed because the checks read the file from disk.
            Editor.Click(main, "saveToolStripMenuItem");

            Assert.Equal("", secondShowing);
            TXDTexture[] textures = Editor.Read(file).Textures;
            Assert.Equal(Microsoft.DirectX.Direct3D.Format.Dxt3, textures[0].TextureFormat);
            Assert.Equal(Microsoft.DirectX.Direct3D.Format.A8R8G8B8, textures[1].TextureFormat);
            // Only RGB is compared, because the alpha is checked on its own.
            Assert.Equal(Color.Blue.ToArgb() & 0xFFFFFF, Pixel(file, 0, 8).ToArgb() & 0xFFFFFF);
            Assert.InRange(Pixel(file, 0, 8).A, 50, 70);
            Assert.Equal(Color.Blue.ToArgb() & 0xFFFFFF, Pixel(file, 1, 8).ToArgb() & 0xFFFFFF);
            // Road's mask is the ramp x * 17: x = 1 gives 17, which is below 40, and x = 14 gives
            // 238, which is above 200.
            Assert.True(Pixel(file, 1, 1).A < 40 && Pixel(file, 1, 14).A > 200, "the ramp of road's own alpha");
            // Sky kept its colour: MakeArchive paints row 8 as (200, 8 * 16, 40).
            Assert.Equal(Color.FromArgb(255, 200, 128, 40), Pixel(file, 2, 8));
        }

        [Fact]
        public void ArchivesAreConvertedInPlaceOrIntoAFolderAndCancelConvertsNothing()
        {
            string one = Editor.MakeArchive(dir, "one.txd", "wall");
            string two = Editor.MakeArchive(dir, "two.txd", "road");
            string output = Directory.CreateDirectory(Path.Combine(dir, "out")).FullName;
            main = Editor.Start();
            // With the window's defaults, one.txd is converted in place.
            replies.Then<ConverterWindow>(w => { List(w, one); Press(w, "goButton"); });
            Editor.Click(main, "archiveConverterToolStripMenuItem");
            Assert.Equal(134283263, Editor.Read(one).GameType);
            Assert.Equal(Say("0269"), Editor.Status(main));

            replies.Then<ConverterWindow>(w =>
            {
                List(w, two);
                Field<RadioButton>(w, "rbVersion1").Checked = true;
                // The output folder is set on the field directly rather than through the folder
                // dialog.
                w.outFolder = output;
                Field<CheckBox>(w, "saveSameCheckBox").Checked = false;
                Press(w, "goButton");
            });
            Editor.Click(main, "archiveConverterToolStripMenuItem");
            // With saveSameCheckBox cleared, the converted copy goes into the output folder and
            // the source keeps its SA type.
            Assert.Equal(268697599, Editor.Read(Path.Combine(output, "two.txd")).GameType);
            Assert.Equal((int)GameTypeEnum.SA, Editor.Read(two).GameType);

            replies.Then<ConverterWindow>(w => { List(w, two); Press(w, "cancelButton"); });
            Editor.Click(main, "archiveConverterToolStripMenuItem");
            Assert.Equal((int)GameTypeEnum.SA, Editor.Read(two).GameType);
            Assert.Equal(Say("0267"), Editor.Status(main));
        }

        [Fact]
        public void MergedArchivesOpenAsANewFileAndCancelMergesNothing()
        {
            string[] inputs = { Editor.MakeArchive(dir, "one.txd", "wall:a", "road"), Editor.MakeArchive(dir, "two.txd", "sky"), Editor.MakeArchive(dir, "three.txd", "sea") };
            string merged = Path.Combine(dir, "merged.txd");
            main = Editor.Start();
            // After this conversion, one.txd has a different game type from the other two inputs
            // of the merge.
            replies.Then<ConverterWindow>(w => { List(w, inputs[0]); Press(w, "goButton"); });
            Editor.Click(main, "archiveConverterToolStripMenuItem");
            replies.Then<MergeWindow>(w =>
            {
                Field<RadioButton>(w, "rbVersion1").Checked = true;
                w.outputFile = merged;
                List(w, inputs);
                Press(w, "goButton");
            });
            Editor.Click(main, "archiveMergeToolStripMenuItem");
            Assert.Equal(268697599, Editor.Read(merged).GameType);
            // The merged file opens as the only archive, with the textures in input order.
            Assert.Equal(new[] { "wall", "road", "sky", "sea" }, main.TextureArchives.Single().TextureArchive.Textures.Select(t => t.TextureName));

            replies.Then<MergeWindow>(w => Press(w, "cancelButton"));
            Editor.Click(main, "archiveMergeToolStripMenuItem");
            Assert.Single(main.TextureArchives);
            Assert.Equal(Say("0268"), Editor.Status(main));
        }

        [Fact]
        public void MipMapsTakeAWholeNumberOfLevelsAndRefuseOtherText()
        {
            // The archive is compressed and saved before the editor opens it.
            string file = Editor.MakeArchive(dir, "one.txd", "wall");
            TXDArchive compressed = Editor.Read(file);
            compressed.compressAll();
            compressed.saveFile();
            main = Editor.Start(file);
            Select(0);
            // "3" is taken and sets 3 levels, "x" and "0" are refused, and null cancels; every
            // pass expects 3 levels afterwards, because only the first one changes anything.
            foreach (string text in new[] { "3", "x", "0", null })
            {
                replies.Then<NumberWindow>(w =>
                {
                    Field<TextBox>(w, "numberTextBox").Text = text;
                    Press(w, text == null ? "cancelButton" : "goButton");
                });
                Editor.Click(main, "generateMipMapsToolStripMenuItem");
                Assert.Equal(text == "3" ? "3 " + Say("0201") : Say(text == null ? "0228" : "0200"), Editor.Status(main));
                Assert.Equal(3, main.TextureArchives[0].TextureArchive.Textures[0].MipMaps);
            }
        }

        [Fact]
        public void SearchListsHitsSelectsTheChosenOneAndRestoresTheSelection()
        {
            // "GLASS" matches glass and glassy without regard to case, but not grass or sand.
            main = Editor.Start(Editor.MakeArchive(dir, "one.txd", "grass", "glass:a"), Editor.MakeArchive(dir, "two.txd", "sand", "glassy"));
            // Archive 0 with texture 0 selected is the selection the restore button is expected to
            // bring back.
            main.SelectedArchive = 0;
            Select(0);
            SearchWindow search = Modeless<SearchWindow>("findToolStripMenuItem");
            ListView hits = Field<ListView>(search, "resultsListView");
            Field<TextBox>(search, "searchTextBox").Text = "zzz";
            Press(search, "searchButton");
            Assert.Equal(Say("0413"), Field<Label>(search, "infoLabel").Text);

            Field<TextBox>(search, "searchTextBox").Text = "GLASS";
            Press(search, "searchButton");
            // Each hit shows its archive's name, with the texture name in its second column.
            Assert.Equal(new[] { "one/glass", "two/glassy" }, hits.Items.Cast<ListViewItem>().Select(i => i.Text + "/" + i.SubItems[1].Text));
            Assert.Equal("GLASS", main.settings.getValue("lastSearch"));
            // Choosing a hit switches the editor to that archive, selects the texture there and
            // clears the other archive's selection.
            hits.Items[1].Selected = true;
            Application.DoEvents();
            Assert.Equal(1, main.SelectedArchive);
            Assert.Equal(new[] { 1 }, main.TextureArchives[1].ListViewControl.SelectedIndices.Cast<int>());
            Assert.Empty(main.TextureArchives[0].ListViewControl.SelectedIndices);

            // The mip maps button acts on the chosen hit only, so two/glassy gets 2 levels while
            // one/glass keeps MakeArchive's 5.
            replies.Then<NumberWindow>(w => { Field<TextBox>(w, "numberTextBox").Text = "2"; Press(w, "goButton"); });
            Press(search, "mipMapsButton");
            Assert.Equal(2, main.TextureArchives[1].TextureArchive.Textures[1].MipMaps);
            Assert.Equal(5, main.TextureArchives[0].TextureArchive.Textures[1].MipMaps);

            Press(search, "restoreButton");
            Assert.Equal(new[] { 0 }, main.TextureArchives[0].ListViewControl.SelectedIndices.Cast<int>());
            // The base Dispose closes only main, so the modeless window is closed here.
            search.Close();
        }

        /// <summary>
        /// A model file in the public chunk layout (type, size, version; containers nest): one
        /// geometry with no faces whose materials use the given texture and mask names.
        /// </summary>
        private string Model(string name, params string[] textureAndMask)
        {
            // Each chunk is a 12-byte header (type, body length, a fixed version) followed by its
            // parts joined into one body.
            Func<int, byte[][], byte[]> chunk = (type, parts) =>
            {
                byte[] body = parts.SelectMany(p => p).ToArray();
                return BitConverter.GetBytes(type).Concat(BitConverter.GetBytes(body.Length)).Concat(BitConverter.GetBytes(0x1803FFFF)).Concat(body).ToArray();
            };
            Func<int[], byte[]> ints = values => values.SelectMany(BitConverter.GetBytes).ToArray();
            // Pads with zeros to the next multiple of 4 and adds at least one zero: "wall" gives 8
            // bytes, "doorm" 8 and "" 4.
            Func<string, byte[]> text = s => chunk(2, new[] { Encoding.ASCII.GetBytes(s.PadRight((s.Length / 4 + 1) * 4, '\0')) });
            byte[] extension = chunk(3, new byte[0][]);
            // Every pair must contain ':', because part [1] is read; "Road:" gives an empty mask
            // name.
            byte[][] materials = textureAndMask.Select(pair => chunk(7, new[] {
                chunk(1, new[] { ints(new[] { 0, -1, 0, 1, 0, 0, 0 }) }),
                chunk(6, new[] { chunk(1, new[] { ints(new[] { 0x1102 }) }), text(pair.Split(':')[0]), text(pair.Split(':')[1]), extension }),
                extension })).ToArray();
            // The material list holds the count, then one -1 per material, then the materials.
            byte[] geometry = chunk(15, new[] {
                chunk(1, new[] { ints(new[] { 0, 0, 0, 1, 0, 0, 0, 0, 0, 0 }) }),
                chunk(8, new[] { chunk(1, new[] { ints(new[] { materials.Length }), ints(materials.Select(m => -1).ToArray()) }) }.Concat(materials).ToArray()),
                extension });
            byte[] model = chunk(16, new[] {
                chunk(1, new[] { ints(new[] { 1, 0, 0 }) }),
                chunk(14, new[] { chunk(1, new[] { ints(new[] { 1 }.Concat(new int[14]).ToArray()) }), extension }),
                chunk(26, new[] { chunk(1, new[] { ints(new[] { 1 }) }), geometry }),
                chunk(20, new[] { chunk(1, new[] { ints(new int[4]) }), extension }) });
            File.WriteAllBytes(Path.Combine(dir, name), model);
            return Path.Combine(dir, name);
        }

        [Fact]
        public void ModelCheckMarksTheNamesTheSelectedArchiveHolds()
        {
            main = Editor.Start(Editor.MakeArchive(dir, "one.txd", "wall:a", "road"));
            DFFCheck check = Modeless<DFFCheck>("dFFToolStripMenuItem");
            ListView names = Field<ListView>(check, "namesListView");
            // The archive holds wall, wall_a and road. The expected list drops empty masks, shows
            // road once, under its first spelling "Road", and marks door and doorm, which the
            // archive lacks, with image 1.
            replies.Then(Model("car.dff", "wall:wall_a", "Road:", "door:doorm", "road:"));
            Press(check, "openButton");
            Assert.Equal(new[] { "wall/0", "wall_a/0", "Road/0", "door/1", "doorm/1" }, names.Items.Cast<ListViewItem>().Select(i => i.Text + "/" + i.ImageIndex));
            // The model's folder is remembered under lastDFFAdd; the trailing separator is trimmed
            // before comparing.
            Assert.Equal(dir, main.settings.getValue("lastDFFAdd").TrimEnd('/', '\\'));

            string broken = Path.Combine(dir, "broken.dff");
            replies.Then(broken);
            // Only the first 200 bytes of the model are kept, so reading it is expected to throw.
            // The list is expected to empty and the label to start with message 0417.
            File.WriteAllBytes(broken, File.ReadAllBytes(Path.Combine(dir, "car.dff")).Take(200).ToArray());
            Press(check, "openButton");
            Assert.Empty(names.Items);
            Assert.StartsWith(Say("0417"), Field<Label>(check, "infoLabel").Text);
            check.Close();
        }

        [Fact]
        public void DebugWindowListsTheHeaderValuesOfEachTexture()
        {
            main = Editor.Start(Editor.MakeArchive(dir, "one.txd", "wall:a", "road"));
            string[][] rows = null;
            replies.Then<DebugControl>(w =>
            {
                // The rows are read inside the reply, while the window is still open, before
                // closing it.
                rows = Field<ListView>(w, "texturesListView").Items.Cast<ListViewItem>().Select(i => i.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(s => s.Text).ToArray()).ToArray();
                Press(w, "closeButton");
            });
            Editor.Click(main, "advancedFuckAboutToolStripMenuItem");
            TXDTexture[] textures = main.TextureArchives[0].TextureArchive.Textures;
            // One row per texture, with columns in this order: name, alpha used, DXTC number,
            // platform, raster format, filter flags, DataSize3 and bytes per pixel.
            Assert.Equal(textures.Select(t => new[] { t.TextureName, t.AlphaUsed.ToString(), t.DXTCNumber.ToString(), t.PlatformID.ToString(), t.RasterFormat.ToString(), t.FilterFlags.ToString(), t.DataSize3.ToString(), t.BytesPerPixel.ToString() }), rows);
        }
    }
}
