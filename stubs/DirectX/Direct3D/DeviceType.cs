// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Kind of device asked for.</summary>
	public enum DeviceType
	{
		Hardware = 1
	}
}
