using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using TXD;
using Xunit;

// Every editor shares the folders beside Application.StartupPath, so its tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace G_TXD.Tests
{
    /// <summary>
    /// Starts frmMain as Program does. frmMain keeps its folders beside Application.StartupPath, which
    /// under a test is the test host's folder: each start there gets a fresh settings file (deleted,
    /// so checkFiles writes the defaults) and the shipped language file. Folders that were not there
    /// before the tests are removed after them (EditorFolders).
    /// </summary>
    static class Editor
    {
        public static string Home
        {
            get { return Application.StartupPath; }
        }

        public static string SettingsFile
        {
            get { return Path.Combine(Home, "config", "G-TXD.gsys"); }
        }

        public static void FreshSettings()
        {
            Directory.CreateDirectory(Path.Combine(Home, "language"));
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "language", "english.lng"), Path.Combine(Home, "language", "english.lng"), true);
            File.Delete(SettingsFile);
        }

        public static frmMain Start(params string[] args)
        {
            frmMain main = new frmMain(args);
            main.Show();
            Application.DoEvents();
            return main;
        }

        /// <summary>
        /// Writes an archive of the newest game format holding 16 x 16 textures of five mip levels,
        /// one for each name; a name ending in ":a" (left out of the texture name) gets an alpha
        /// mask, a left-to-right ramp, named name_a.
        /// </summary>
        public static string MakeArchive(string dir, string file, params string[] names)
        {
            TXDArchive archive = new TXDArchive(Path.Combine(dir, file), 0, (int)GameTypeEnum.SA);
            List<AddingTexture> adding = new List<AddingTexture>();
            foreach (string entry in names)
            {
                string name = entry.Split(':')[0];
                bool alpha = entry.EndsWith(":a");
                using (Bitmap colour = new Bitmap(16, 16, PixelFormat.Format32bppArgb))
                using (Bitmap mask = new Bitmap(16, 16, PixelFormat.Format32bppArgb))
                {
                    for (int x = 0; x < 16; x++)
                    {
                        for (int y = 0; y < 16; y++)
                        {
                            colour.SetPixel(x, y, Color.FromArgb(255, 200, y * 16, 40));
                            mask.SetPixel(x, y, Color.FromArgb(255, x * 17, x * 17, x * 17));
                        }
                    }
                    colour.Save(Path.Combine(dir, name + ".png"), ImageFormat.Png);
                    mask.Save(Path.Combine(dir, name + "_a.png"), ImageFormat.Png);
                }
                AddingTexture texture = new AddingTexture(name, Path.Combine(dir, name + ".png"), alpha ? name + "_a" : "", Path.Combine(dir, name + "_a.png"), 0, alpha);
                texture.MipLevels = 5;
                adding.Add(texture);
            }
            Assert.True(archive.addTextures(adding.ToArray()), archive.DebugMessages);
            Assert.True(archive.saveFile(), archive.DebugMessages);
            archive.Dispose();
            return Path.Combine(dir, file);
        }

        /// <summary>
        /// The archive as it is on disk.
        /// </summary>
        public static TXDArchive Read(string file)
        {
            TXDArchive archive = new TXDArchive(file);
            Assert.True(archive.loadFile(null, 0), archive.DebugMessages);
            return archive;
        }

        public static T Get<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(owner);
        }

        public static object Call(object owner, string name, params object[] args)
        {
            return owner.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).Invoke(owner, args);
        }

        /// <summary>
        /// Raises a control's event as Windows Forms does (its protected On... method).
        /// </summary>
        public static void Raise(Control target, string method, EventArgs args)
        {
            target.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(target, new object[] { args });
        }

        public static void Click(frmMain main, string item)
        {
            Get<ToolStripItem>(main, item).PerformClick();
            Application.DoEvents();
        }

        public static string Status(frmMain main)
        {
            return Get<ToolStripStatusLabel>(main, "SBMain").Text;
        }
    }

    /// <summary>
    /// The program's folders that the tests made, removed when the tests are done.
    /// </summary>
    public class EditorFolders : IDisposable
    {
        private static readonly string[] names = { "base", "config", "temp", "downloads", "gui", "help", "language", "templates" };
        private readonly string[] made = names.Where(n => !Directory.Exists(Path.Combine(Editor.Home, n))).ToArray();

        public void Dispose()
        {
            foreach (string name in made)
            {
                if (Directory.Exists(Path.Combine(Editor.Home, name)))
                    Directory.Delete(Path.Combine(Editor.Home, name), true);
            }
        }
    }

    [CollectionDefinition("editor")]
    public class EditorCollection : ICollectionFixture<EditorFolders>
    {
    }

    /// <summary>
    /// Answers the modal boxes the editor opens, from a timer that ticks inside their modal loop,
    /// and keeps what each said (Mono's message box keeps its text in msgbox_text, other boxes are
    /// named by their type). A file dialog gets FilePath typed in and is accepted; a box with a
    /// button named Press has it clicked; any other box is closed with Answer.
    /// </summary>
    class ModalBoxes : IDisposable
    {
        private readonly Timer timer = new Timer { Interval = 100 };
        public readonly List<string> Said = new List<string>();
        public DialogResult Answer = DialogResult.Yes;
        public string FilePath;
        public string Press;

        public ModalBoxes(Form main)
        {
            timer.Tick += delegate { Close(main); };
            timer.Start();
        }

        private void Close(Form main)
        {
            foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f != main && f.Modal).ToArray())
            {
                FieldInfo text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                Said.Add(text == null ? box.GetType().Name : (string)text.GetValue(box));
                Control[] named = Press == null ? new Control[0] : box.Controls.Find(Press, true);
                Button accept = All(box).OfType<Button>().FirstOrDefault(b => b.Text == "Open" || b.Text == "Save");
                if (accept != null)
                {
                    All(box).OfType<ComboBox>().First(c => c.GetType() == typeof(ComboBox) && c.DropDownStyle == ComboBoxStyle.DropDown).Text = FilePath;
                    accept.PerformClick();
                }
                else if (named.Length > 0)
                    ((Button)named[0]).PerformClick();
                else
                    box.DialogResult = Answer;
            }
        }

        private static IEnumerable<Control> All(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                yield return child;
                foreach (Control grandChild in All(child))
                    yield return grandChild;
            }
        }

        public void Dispose()
        {
            timer.Dispose();
        }
    }
}
