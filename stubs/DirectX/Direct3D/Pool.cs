// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Memory pool of a resource (all textures here live in main memory).</summary>
	public enum Pool
	{
		Managed = 1
	}
}
