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
    /// What each test of the editor starts from: fresh settings, a folder of its own and Replies for
    /// the modal windows; the editor it started is closed after it.
    /// </summary>
    public abstract class EditorTest : IDisposable
    {
        static EditorTest()
        {
            XDisplay.Hold();
            // Mono's file dialog starts in the Desktop folder and refuses a typed path while it is missing.
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop));
        }

        protected readonly string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        protected readonly Replies replies = new Replies();
        protected frmMain main;

        protected EditorTest()
        {
            Editor.FreshSettings();
            Directory.CreateDirectory(dir);
        }

        public virtual void Dispose()
        {
            if (main != null && !main.IsDisposed)
                main.Close();
            Directory.Delete(dir, true);
            replies.Dispose();
        }

        protected string Say(string key)
        {
            return main.language.getValue(key);
        }

        /// <summary>
        /// A field of the object or of a class it is built on.
        /// </summary>
        protected static T Field<T>(object owner, string name)
        {
            for (Type type = owner.GetType(); ; type = type.BaseType)
            {
                FieldInfo field = type.GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance);
                if (field != null)
                    return (T)field.GetValue(owner);
            }
        }
    }

    /// <summary>
    /// Answers the modal windows the editor opens, from a timer that ticks inside their modal loop,
    /// each showing with the next reply queued (given once the tick is over, so that a window the
    /// reply opens is answered in its own loop): a DialogResult closes a message box (whose text is
    /// kept in Said), a path is typed into a file dialog and accepted ("" accepts a folder dialog as
    /// it stands), an action does what a user does in any other window (Then&lt;T&gt;: a window of
    /// type T). With nothing queued a window is cancelled, and so is one still open 10 seconds after
    /// its reply, or at once when its reply throws; the first such throw is reported when the test ends.
    /// </summary>
    public class Replies : IDisposable
    {
        private readonly Timer timer = new Timer { Interval = 50 };
        public readonly Queue<object> Waiting = new Queue<object>();
        public readonly List<string> Said = new List<string>();
        private readonly Dictionary<Form, int> answered = new Dictionary<Form, int>();
        private Exception failure;

        public Replies()
        {
            timer.Tick += delegate { Answer(); };
            timer.Start();
        }

        public Replies Then(object reply)
        {
            Waiting.Enqueue(reply);
            return this;
        }

        public Replies Then<T>(Action<T> reply) where T : Form
        {
            return Then((object)(Action<Form>)(f => reply((T)f)));
        }

        private void Answer()
        {
            foreach (Form box in answered.Keys.ToArray().Where(f => ++answered[f] == 200).ToArray())
                box.DialogResult = DialogResult.Cancel;
            foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.Visible && !answered.ContainsKey(f)).ToArray())
            {
                answered[box] = 0;
                box.VisibleChanged += delegate { answered.Remove(box); };
                object reply = Waiting.Count > 0 ? Waiting.Dequeue() : DialogResult.Cancel;
                FieldInfo text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
                if (text != null)
                    Said.Add((string)text.GetValue(box));
                box.BeginInvoke((MethodInvoker)delegate { Give(box, reply); });
            }
        }

        private void Give(Form box, object reply)
        {
            try
            {
                if (reply is string)
                {
                    ComboBox name = All(box).OfType<ComboBox>().FirstOrDefault(c => c.GetType() == typeof(ComboBox) && c.DropDownStyle == ComboBoxStyle.DropDown);
                    if (name != null)
                        name.Text = (string)reply;
                    // Mono's file view makes thumbnails of a folder's images on a thread that holds a
                    // lock while it waits for this thread, and closing the dialog waits for that lock:
                    // the lock is taken first, running what the thread waits for.
                    Control view = All(box).FirstOrDefault(c => c.GetType().Name == "MWFFileView");
                    object thumbnails = view == null ? null : Editor.Get<object>(view, "thumbCreator");
                    object busy = thumbnails == null ? new object() : Editor.Get<object>(thumbnails, "lockobject");
                    while (!System.Threading.Monitor.TryEnter(busy))
                        Application.DoEvents();
                    All(box).OfType<Button>().First(b => b.Text == "Open" || b.Text == "Save" || b.Text == "OK").PerformClick();
                    System.Threading.Monitor.Exit(busy);
                }
                else if (reply is DialogResult)
                    box.DialogResult = (DialogResult)reply;
                else
                    ((Action<Form>)reply)(box);
            }
            catch (Exception e)
            {
                failure = failure ?? e;
                box.DialogResult = DialogResult.Cancel;
            }
        }

        private static IEnumerable<Control> All(Control parent)
        {
            return parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All(c)));
        }

        public void Dispose()
        {
            timer.Dispose();
            if (failure != null)
                throw failure;
        }
    }
}
