// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
using System.Drawing;
using System.Windows.Forms;

namespace Microsoft.DirectX.Direct3D
{
	/// <summary>
	/// The rendering device. A plain stand-in: textures, sprites and meshes take it, nothing is drawn
	/// or presented on the screen. A frame's drawing goes between BeginScene and EndScene.
	/// </summary>
	public class Device
	{
		private bool inScene;

		public Device(int adapter, DeviceType deviceType, Control renderWindow, CreateFlags behaviorFlags, params PresentParameters[] presentationParameters)
		{
		}

		public void Clear(ClearFlags flags, Color color, float zdepth, int stencil)
		{
		}

		public void BeginScene()
		{
			if(inScene)
			{
				throw new InvalidCallException();
			}
			inScene = true;
		}

		public void EndScene()
		{
			if(!inScene)
			{
				throw new InvalidCallException();
			}
			inScene = false;
		}

		public void Present()
		{
		}

		public void Dispose()
		{
		}
	}
}
