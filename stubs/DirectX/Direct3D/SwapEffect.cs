// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>How a presented frame replaces the one before.</summary>
	public enum SwapEffect
	{
		Discard = 1
	}
}
