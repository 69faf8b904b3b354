// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>How a device presents its frames.</summary>
	public class PresentParameters
	{
		public bool Windowed;
		public SwapEffect SwapEffect;
	}
}
