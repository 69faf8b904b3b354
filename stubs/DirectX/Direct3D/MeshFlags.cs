// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Options for creating a mesh.</summary>
	public enum MeshFlags
	{
		Managed = 0x220
	}
}
