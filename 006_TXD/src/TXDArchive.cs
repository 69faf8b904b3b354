using System;
using Microsoft.DirectX.Direct3D;

namespace TXD
{
	/// <summary>
	/// A texture archive: reads the texture dictionary at an offset in a file, edits its textures
	/// and writes it back in the layout of its GameType.
	/// </summary>
	public class TXDArchive : IDisposable
	{
		#region Class Methods
			public TXDArchive(string archiveFile)
			{
				this.archiveFile = archiveFile;
			}

			/// <summary>A new empty archive of the given game type.</summary>
			public TXDArchive(string archiveFile, long offset, int gameType)
			{
				this.archiveFile = archiveFile;
				this.offset = offset;
				this.gameType = gameType;
			}

			public bool loadFile(Device device, long offset) { return false; }
			public bool saveFile() { return false; }
			public bool addTextures(AddingTexture[] newTextures) { return false; }
			public bool replaceTexture(AddingTexture newTexture, int index) { return false; }
			public bool extractTexture(int index, string file, ImageFileFormat format) { return false; }
			public void checkRasterFormat(int index) {}
			public void compressAll() {}
			public bool mergeArchive(TXDArchive archive) { return false; }
			public void killArrayItems(int[] indexes) {}
			public void increaseTextureArray(int amount) {}
			public Texture generateTexture(Texture texture, Texture alpha, ImageInformation information) { return null; }
			public Texture filpTexture(Texture texture, int width, int height, bool vertically) { return null; }
			public void Dispose() {}
		#endregion

		#region Class Properties
			public TXDTexture[] Textures { get { return textures; } set { textures = value; } }
			public short TextureCount { get { return textureCount; } set { textureCount = value; } }
			public int GameType { get { return gameType; } set { gameType = value; } }
			public string ArchiveFile { get { return archiveFile; } set { archiveFile = value; } }
			public long Offset { get { return offset; } set { offset = value; } }
			public string DebugMessages { get { return debugMessages; } set { debugMessages = value; } }
		#endregion

		#region Class Members
			private TXDTexture[] textures = new TXDTexture[0];
			private short textureCount;
			private int gameType;
			private string archiveFile;
			private long offset;
			private string debugMessages = "";
		#endregion
	}
}
