// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>How images are filtered when copied or scaled. None copies without scaling (outside the source is transparent black).</summary>
	public enum Filter
	{
		None = 1,
		Linear = 3
	}
}
