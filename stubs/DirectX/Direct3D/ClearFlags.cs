// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>What Device.Clear clears.</summary>
	public enum ClearFlags
	{
		Target = 1
	}
}
