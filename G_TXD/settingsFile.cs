using System.Collections.Generic;
using System.IO;
using System.Text;

namespace G_TXD
{
    /// <summary>
    /// A settings or language file of key=value lines; lines starting with // are comments. It is
    /// read in the encoding its byte-order mark names and written back in UTF-16, as checkFiles
    /// writes it, keeping its comments and line order. A key the file does not hold reads as "".
    /// </summary>
    public class settingsFile
    {
        private string file;
        private List<string> lines = new List<string>();

        public settingsFile(string file)
        {
            this.file = file;
            if (!File.Exists(file))
                return;
            using (StreamReader reader = new StreamReader(file, Encoding.UTF8, true))
            {
                string line;
                while ((line = reader.ReadLine()) != null)
                    lines.Add(line);
            }
        }

        private int find(string key)
        {
            for (int i = 0; i < lines.Count; i++)
            {
                if (!lines[i].StartsWith("//") && lines[i].StartsWith(key + "="))
                    return i;
            }
            return -1;
        }

        public string getValue(string key)
        {
            int i = find(key);
            return i == -1 ? "" : lines[i].Substring(key.Length + 1);
        }

        public void setValue(string key, string value)
        {
            int i = find(key);
            if (i == -1)
                lines.Add(key + "=" + value);
            else
                lines[i] = key + "=" + value;
        }

        public void saveFile()
        {
            using (StreamWriter writer = new StreamWriter(file, false, Encoding.Unicode))
            {
                foreach (string line in lines)
                    writer.Write(line + "\r\n");
            }
        }
    }
}
