// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Flags for locking a texture level.</summary>
	public enum LockFlags
	{
		None = 0
	}
}
