// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>What an image file holds, as read by TextureLoader.ImageInformationFromFile.</summary>
	public struct ImageInformation
	{
		private int width;
		private int height;

		public int Width { get { return width; } set { width = value; } }
		public int Height { get { return height; } set { height = value; } }
	}
}
