/*
 * Pairs a file index with a texture index; the constructor sets both, and each property reads or
 * overwrites its field.
 */
namespace G_TXD
{
    public class SearchResult
    {
        int fileIndex;
        int textureIndex;

        /// <summary>
        /// Neither index is range-checked, so negative or out-of-bounds values are stored as given.
        /// </summary>
        public SearchResult(int fileIndex, int textureIndex)
        {
            this.fileIndex = fileIndex;
            this.textureIndex = textureIndex;
        }

        public int FileIndex
        {
            get { return fileIndex; }
            set { fileIndex = value; }
        }

        public int TextureIndex
        {
            get { return textureIndex; }
            set { textureIndex = value; }
        }
    }
}
