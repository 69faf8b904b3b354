// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>One colour of a palette.</summary>
	public struct PaletteEntry
	{
		public byte Red;
		public byte Green;
		public byte Blue;
		public byte Flags;
	}
}
