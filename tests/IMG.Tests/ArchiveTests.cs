/*
 * Tests the disk-image archive classes for the three archive kinds the factory opens. Kinds 0 and
 * 1 keep their directory in a separate .dir file, and kind 2 keeps it at the start of the .img
 * behind a "VER2" tag. Each test builds an archive with Make, opens it through IMGFactory, calls
 * one operation, and then reopens the file from disk. The reopened archive shows what was written:
 * entry names, offsets and sizes in 2048-byte sectors, and the extracted bytes.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using IMG;
using Xunit;

// Each test builds its archives in its own temporary folder (capital letters in its name, as user folders have).
public class ArchiveTests : IDisposable
{
    /// <summary>
    /// xUnit makes a new instance for each test, so every test gets a fresh folder that Dispose
    /// deletes with everything in it.
    /// </summary>
    readonly string dir = Path.Combine(Path.GetTempPath(), "IMG-Tests-" + Guid.NewGuid().ToString("N"));

    /// <summary>
    /// A static constructor runs once, before the first instance of the class is created.
    /// </summary>
    static ArchiveTests() { XDisplay.Hold(); }

    public ArchiveTests() { Directory.CreateDirectory(dir); }

    public void Dispose() { Directory.Delete(dir, true); }

    // A chunk as models and texture archives start: type, body size, version, then the body.
    static byte[] Chunk(int body, byte fill)
    {
        // Filling every byte with 'fill' makes each file's contents distinct, so a misplaced
        // sector shows up in the byte comparisons. Chunk(100, 1) is 112 bytes, which is one
        // sector. Chunk(3000, 2) is 3012 bytes, which is two sectors.
        byte[] data = Enumerable.Repeat(fill, 12 + body).ToArray();
        BitConverter.GetBytes(0x16).CopyTo(data, 0);
        BitConverter.GetBytes(body).CopyTo(data, 4);
        BitConverter.GetBytes(0x1803FFFF).CopyTo(data, 8);
        return data;
    }

    static byte[] Padded(byte[] data)
    {
        // Rounds up to whole sectors with zero fill, which is what extractFile is expected to
        // return. For example, 3012 bytes become 4096.
        byte[] padded = new byte[(data.Length + 2047) / 2048 * 2048];
        data.CopyTo(padded, 0);
        return padded;
    }

    // Sector of the first file when nothing is left empty: after the header of a version-2 archive.
    static int First(int kind) { return kind == 2 ? 1 : 0; }

    string Save(string name, byte[] data)
    {
        string path = Path.Combine(dir, name);
        File.WriteAllBytes(path, data);
        return path;
    }

    // Writes name.img (with name.dir for kinds 0 and 1) holding the files one after another from sector 'first'.
    string Make(int kind, string name, int first, params byte[][] files)
    {
        MemoryStream entries = new MemoryStream();
        BinaryWriter w = new BinaryWriter(entries);
        // The version-2 header is the four tag bytes followed by the entry count. The test's
        // caller must choose a 'first' sector large enough for the 8 + 32 × n directory bytes.
        if(kind == 2) { w.Write(Encoding.ASCII.GetBytes("VER2")); w.Write(files.Length); }
        int offset = first;
        int[] offsets = new int[files.Length];
        for(int i = 0; i < files.Length; i++)
        {
            offsets[i] = offset;
            // Sizes are stored in whole sectors, rounded up, and not in bytes.
            int size = (files[i].Length + 2047) / 2048;
            w.Write(offset);
            w.Write(size);
            // Each entry is 32 bytes: offset, size, and a 24-byte NUL-padded name such as
            // "a0.txd".
            w.Write(Encoding.ASCII.GetBytes((name + i + ".txd").PadRight(24, '\0')));
            offset += size;
        }
        // The image ends at the last file's sector. Any sectors before 'first' stay zero, which is
        // how tests leave a gap.
        byte[] img = new byte[offset * 2048];
        for(int i = 0; i < files.Length; i++) files[i].CopyTo(img, offsets[i] * 2048);
        // The directory is copied in last, over the zeroed leading sectors, so it never overwrites
        // file data as long as it fits before 'first'.
        if(kind == 2) entries.ToArray().CopyTo(img, 0);
        else Save(name + ".dir", entries.ToArray());
        return Save(name + ".img", img);
    }

    static IMGArchive Open(int kind, string img) { return new IMGFactory().createArchive(kind, img); }

    byte[] Extract(IMGArchive archive, int index, bool pure = false)
    {
        // Every extraction overwrites the same out.bin, so each result is read back before the
        // next call.
        string output = Path.Combine(dir, "out.bin");
        if(pure) archive.extractPureFile(output, index);
        else archive.extractFile(output, index);
        return File.ReadAllBytes(output);
    }

    static string[] Names(IMGArchive archive) { return archive.Files.Select(f => f.Name).ToArray(); }

    static long[] Offsets(IMGArchive archive) { return archive.Files.Select(f => f.Offset).ToArray(); }

    [Theory, InlineData(0), InlineData(1), InlineData(2)]
    public void OpenListsTheEntries(int kind)
    {
        IMGArchive archive = Open(kind, Make(kind, "a", First(kind), Chunk(100, 1), Chunk(3000, 2)));
        // A successful open leaves DebugMessages null and not empty.
        Assert.Null(archive.DebugMessages);
        Assert.Equal(new[] { "a0.txd", "a1.txd" }, Names(archive));
        Assert.Equal(new long[] { First(kind), First(kind) + 1 }, Offsets(archive));
        // 112 bytes round up to 1 sector and 3012 bytes round up to 2.
        Assert.Equal(new long[] { 1, 2 }, archive.Files.Select(f => f.Size));
    }

    [Fact]
    public void BadFilesReportThroughDebugMessages()
    {
        string img = Make(0, "a", 0, Chunk(10, 1));
        // Without its .dir file, a kind-0 archive cannot be listed. A text file fails the kind-2
        // check because it lacks the "VER2" tag.
        File.Delete(Path.Combine(dir, "a.dir"));
        Assert.Equal("Unable to read archive, no dir file", Open(0, img).DebugMessages);
        Assert.Equal("Not a version 2.0 img archive", Open(2, Save("notes.txt", Encoding.ASCII.GetBytes("some text"))).DebugMessages);
    }

    [Theory, InlineData(0), InlineData(2)]
    public void ExtractGivesWholeSectorsOrJustTheChunk(int kind)
    {
        byte[] chunk = Chunk(3000, 7);
        IMGArchive archive = Open(kind, Make(kind, "a", First(kind), Chunk(10, 1), chunk));
        Assert.Equal(Padded(chunk), Extract(archive, 1));
        // The pure extraction is expected to stop at the chunk's own end, 12 + 3000 = 3012 bytes,
        // and not at the sector boundary.
        Assert.Equal(chunk, Extract(archive, 1, true));
    }

    [Theory, InlineData(0), InlineData(2)]
    public void AddWritesAfterTheLastFileAndShortensLongNames(int kind)
    {
        string img = Make(kind, "a", First(kind), Chunk(10, 1));
        byte[] model = Chunk(5000, 2), other = Chunk(20, 3);
        Open(kind, img).addFile(new[] { Save("new.dff", model), Save("a_rather_long_model_name_here.dff", other), Save("a_long_name_without_extension", other) });
        IMGArchive archive = Open(kind, img);
        // Names are cut to fit the 24-byte field while keeping the extension. The 20-character
        // stem "a_rather_long_model_" plus ".dff" makes 24. A name without an extension keeps its
        // first 24 characters.
        Assert.Equal(new[] { "a0.txd", "new.dff", "a_rather_long_model_.dff", "a_long_name_without_exte" }, Names(archive));
        Assert.Equal(Padded(model), Extract(archive, 1));
        Assert.Equal(Padded(other), Extract(archive, 2));
    }

    [Theory, InlineData(0), InlineData(2)]
    public void AddToAnEmptyArchive(int kind)
    {
        // With no files, a kind-0 archive is an empty .img with an empty .dir. A kind-2 archive is
        // one sector holding only the header with count 0.
        string img = Make(kind, "a", First(kind));
        IMGArchive archive = Open(kind, img);
        Assert.Empty(archive.Files);
        byte[] model = Chunk(100, 4);
        archive.addFile(new[] { Save("x.dff", Chunk(10, 5)), Save("y.dff", model) });
        archive = Open(kind, img);
        Assert.Equal(new[] { "x.dff", "y.dff" }, Names(archive));
        Assert.Equal(Padded(model), Extract(archive, 1));
    }

    [Fact]
    public void Version2AddMovesTheLowestFileToMakeRoomInTheDirectory()
    {
        // 8 + 63 * 32 = 2024 bytes of directory: one more entry would run into the file at sector 1.
        byte[][] files = Enumerable.Range(0, 63).Select(i => Chunk(100, (byte)i)).ToArray();
        string img = Make(2, "a", 1, files);
        byte[] model = Chunk(100, 200);
        Open(2, img).addFile(new[] { Save("new.dff", model) });
        IMGArchive archive = Open(2, img);
        Assert.Equal(64, archive.Files.Length);
        // The file at sector 1 goes to sector 64, just past the last file at 63. The added file
        // follows at 65. Entry order is unchanged: the moved file stays at index 0.
        Assert.Equal(64, archive.Files[0].Offset);
        Assert.Equal(65, archive.Files[63].Offset);
        for(int i = 0; i < 63; i++) Assert.Equal(Padded(files[i]), Extract(archive, i));
        Assert.Equal(Padded(model), Extract(archive, 63));
    }

    [Theory, InlineData(0), InlineData(2)]
    public void ReplaceSmallerInItsSlotAndLargerAtTheEnd(int kind)
    {
        string img = Make(kind, "a", First(kind), Chunk(3000, 1), Chunk(3000, 2), Chunk(10, 3));
        byte[] small = Chunk(50, 4), large = Chunk(9000, 5);
        Open(kind, img).replaceFiles(new[] { 0, 1 }, new[] { Save("s.txd", small), Save("l.txd", large) });
        IMGArchive archive = Open(kind, img);
        Assert.Equal(new[] { "a0.txd", "a1.txd", "a2.txd" }, Names(archive));
        // The 62-byte replacement fits the two sectors of entry 0 and stays at F. The 9012-byte
        // one needs 5 sectors, so it goes after the end at F+5. Entry 2 stays at F+4.
        Assert.Equal(new long[] { First(kind), First(kind) + 5, First(kind) + 4 }, Offsets(archive));
        Assert.Equal(Padded(small), Extract(archive, 0));
        Assert.Equal(Padded(large), Extract(archive, 1));
    }

    [Theory, InlineData(0), InlineData(2)]
    public void DeleteMarksThenRebuildsTheDirectory(int kind)
    {
        string img = Make(kind, "a", First(kind), Chunk(10, 1), Chunk(10, 2), Chunk(10, 3));
        IMGArchive archive = Open(kind, img);
        archive.Files[1].Deleted = true;
        // Setting Deleted only marks the entry. The directory on disk changes only when rebuildDIR
        // writes it.
        archive.rebuildDIR(1);
        archive = Open(kind, img);
        Assert.Equal(new[] { "a0.txd", "a2.txd" }, Names(archive));
        // Once the entry is gone, index 1 reads the former third file's data.
        Assert.Equal(Padded(Chunk(10, 3)), Extract(archive, 1));
    }

    [Theory, InlineData(0), InlineData(2)]
    public void RebuildPacksTheFilesThroughTempFilesBesideTheArchive(int kind)
    {
        byte[] first = Chunk(3000, 1), second = Chunk(10, 2);
        // Leaves three empty sectors before the first file. The image is (F+6) × 2048 bytes, and
        // rebuilding should drop those three sectors.
        string img = Make(kind, "a", First(kind) + 3, first, second);
        IMGArchive archive = Open(kind, img);
        ToolStripProgressBar bar = new ToolStripProgressBar();
        archive.rebuild(bar);
        Assert.True(bar.Value > 0);
        // The two-sector and one-sector files packed from sector F give a length of F+3 sectors.
        Assert.Equal((First(kind) + 3) * 2048, new FileInfo(img).Length);
        Assert.False(File.Exists(img + ".tmp"));
        archive = Open(kind, img);
        Assert.Equal(new long[] { First(kind), First(kind) + 2 }, Offsets(archive));
        Assert.Equal(Padded(first), Extract(archive, 0));
        Assert.Equal(Padded(second), Extract(archive, 1));
    }

    // A gap before the other archive's files: they are appended packed, so the merged offsets are not the other's.
    [Theory, InlineData(0, 0, 0), InlineData(0, 2, 0), InlineData(2, 0, 0), InlineData(0, 0, 2)]
    public void MergeAppendsTheOtherArchive(int kind, int otherKind, int gap)
    {
        byte[] x = Chunk(3000, 2), y = Chunk(10, 3);
        string img = Make(kind, "a", First(kind), Chunk(10, 1));
        IMGArchive other = Open(otherKind, Make(otherKind, "b", First(otherKind) + gap, x, y));
        Open(kind, img).mergeArchive(other);
        IMGArchive archive = Open(kind, img);
        Assert.Equal(new[] { "a0.txd", "b0.txd", "b1.txd" }, Names(archive));
        Assert.Equal(Padded(x), Extract(archive, 1));
        Assert.Equal(Padded(y), Extract(archive, 2));
    }

    [Theory, InlineData(0), InlineData(2)]
    public void MoveFilesToEnd(int kind)
    {
        byte[][] files = Enumerable.Range(0, 4).Select(i => Chunk(10, (byte)i)).ToArray();
        string img = Make(kind, "a", First(kind), files);
        Open(kind, img).moveFilesToEnd(new[] { 0, 1, 2 });
        IMGArchive archive = Open(kind, img);
        Assert.Equal(new[] { "a3.txd", "a0.txd", "a1.txd", "a2.txd" }, Names(archive));
        // The reopened listing follows the new positions, so a3 comes first and index 1 now reads
        // a0's bytes.
        Assert.Equal(Padded(files[0]), Extract(archive, 1));
    }
}
