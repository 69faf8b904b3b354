// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Pixel formats of a texture level (values as in Direct3D). Dxt1/Dxt3 levels hold raw 4x4 blocks.</summary>
	public enum Format
	{
		A8R8G8B8 = 21,
		X8R8G8B8 = 22,
		R5G6B5 = 23,
		A1R5G5B5 = 25,
		A4R4G4B4 = 26,
		Dxt1 = 0x31545844,
		Dxt3 = 0x33545844
	}
}
