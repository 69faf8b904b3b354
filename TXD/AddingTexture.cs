/*
 * Holds the settings for one texture waiting to be added: its name and source file, an optional
 * alpha image's name and file, a compression value, whether the alpha is used, and a mip level
 * count. The constructor fills every field except the mip level count, and each property reads or
 * writes its field directly, with no checks on null strings or number ranges.
 */
using System;
using System.Windows.Forms;

namespace TXD
{
    public class AddingTexture
    {

        #region Variables

        // Texture Loading Variables
        private string textureName;
        private string textureFile;
        private string alphaName;
        private string alphaFile;
        /// <summary>
        /// The only constructor overwrites both of these initial values, so only mipLevels keeps
        /// its initializer.
        /// </summary>
        private Boolean alphaUsed = false;
        private int compression = 1;
        private int mipLevels = 1;

        #endregion

        #region Methods

        /// <summary>
        /// alphaName and alphaFile are stored as given even when alphaUsed is false; nothing here
        /// compares them with that flag.
        /// </summary>
        public AddingTexture(string textureName, string textureFile, string alphaName, string alphaFile, int compression, bool alphaUsed)
        {
            this.textureName = textureName;
            this.textureFile = textureFile;
            this.alphaName = alphaName;
            this.alphaFile = alphaFile;
            this.compression = compression;
            this.alphaUsed = alphaUsed;
        }

        #endregion

        #region Property

        public string TextureName
        {
            get
            {
                return textureName;
            }
            set
            {
                textureName = value;
            }
        }
        public string TextureFile
        {
            get
            {
                return textureFile;
            }
            set
            {
                textureFile = value;
            }
        }
        public string AlphaName
        {
            get
            {
                return alphaName;
            }
            set
            {
                alphaName = value;
            }
        }
        public string AlphaFile
        {
            get
            {
                return alphaFile;
            }
            set
            {
                alphaFile = value;
            }
        }
        /// <summary>
        /// Any int is accepted; this class gives no meaning to the value.
        /// </summary>
        public int Compression
        {
            get
            {
                return compression;
            }
            set
            {
                compression = value;
            }
        }
        public bool AlphaUsed
        {
            get
            {
                return alphaUsed;
            }
            set
            {
                alphaUsed = value;
            }
        }
        /// <summary>
        /// The constructor never sets this, so every new instance reads 1 until it is assigned.
        /// </summary>
        public int MipLevels
        {
            get
            {
                return mipLevels;
            }
            set
            {
                mipLevels = value;
            }
        }

        #endregion

    }
}
