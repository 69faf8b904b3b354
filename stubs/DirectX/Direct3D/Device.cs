// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>
	/// The rendering device. A plain stand-in: textures, sprites and meshes take it, nothing is drawn
	/// or presented on the screen.
	/// </summary>
	public class Device
	{
	}
}
