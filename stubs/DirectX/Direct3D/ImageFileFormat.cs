// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Image file formats that TextureLoader.Save writes.</summary>
	public enum ImageFileFormat
	{
		Bmp = 0,
		Jpg = 1,
		Tga = 2,
		Png = 3,
		Dds = 4
	}
}
