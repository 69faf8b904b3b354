// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Format and size of one texture level, as given by Texture.GetLevelDescription.</summary>
	public struct SurfaceDescription
	{
		private Format format;
		private int width;
		private int height;

		public Format Format { get { return format; } set { format = value; } }
		public int Width { get { return width; } set { width = value; } }
		public int Height { get { return height; } set { height = value; } }
	}
}
