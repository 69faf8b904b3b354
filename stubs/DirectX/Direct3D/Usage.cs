// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Usage flags of a resource.</summary>
	public enum Usage
	{
		None = 0
	}
}
