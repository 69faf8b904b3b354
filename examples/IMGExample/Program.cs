using System;
using System.IO;
using IMG;

// Opens the archive named on the command line (a version-2 .img, or an .img with its .dir),
// lists its entries and extracts one (the named entry, else the first) into the current folder.
class Program
{
    static int Main(string[] args)
    {
        if(args.Length == 0)
        {
            Console.WriteLine("usage: IMGExample <archive.img> [entry name]");
            return 1;
        }

        byte[] head = new byte[4];
        using(FileStream fs = File.OpenRead(args[0])) fs.Read(head, 0, 4);
        int gameType = System.Text.Encoding.ASCII.GetString(head) == "VER2" ? 2 : 0;

        IMGArchive archive = new IMGFactory().createArchive(gameType, args[0]);
        if(archive.DebugMessages != null)
        {
            Console.WriteLine(archive.DebugMessages);
            return 1;
        }

        Console.WriteLine("{0}: type {1}, {2} entries", args[0], gameType, archive.Files.Length);
        int index = archive.Files.Length > 0 ? 0 : -1;
        for(int i = 0; i < archive.Files.Length; i++)
        {
            DIRItem item = archive.Files[i];
            Console.WriteLine("{0,4}  {1,-24}  sector {2,6}  {3,5} sectors", i, item.Name, item.Offset, item.Size);
            if(args.Length > 1 && item.LowerCaseName == args[1].ToLower()) index = i;
        }

        if(index >= 0)
        {
            archive.extractFile(archive.Files[index].Name, index);
            Console.WriteLine("extracted {0} ({1} bytes)", archive.Files[index].Name, new FileInfo(archive.Files[index].Name).Length);
        }
        return 0;
    }
}
