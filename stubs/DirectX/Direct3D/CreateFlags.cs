// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>How a device is created.</summary>
	public enum CreateFlags
	{
		SoftwareVertexProcessing = 0x20
	}
}
