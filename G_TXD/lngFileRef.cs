namespace G_TXD
{
    /// <summary>
    /// A language the language menu offers: the name shown (the file's menuName) and its file.
    /// </summary>
    public class lngFileRef
    {
        private string name;
        private string file;

        public lngFileRef(string name, string file)
        {
            this.name = name;
            this.file = file;
        }

        public string Name
        {
            get { return name; }
        }

        public string File
        {
            get { return file; }
        }
    }
}
