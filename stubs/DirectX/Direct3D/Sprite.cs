// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
using System.Drawing;

namespace Microsoft.DirectX.Direct3D
{
	/// <summary>
	/// Draws textures in screen space. A plain stand-in: the calls are accepted and nothing is shown.
	/// </summary>
	public class Sprite
	{
		public Sprite(Device device)
		{
		}

		public void Begin(SpriteFlags flags)
		{
		}

		public void Draw2D(Texture srcTexture, Point rotationCenter, float rotationAngle, Point position, Color color)
		{
		}

		public void End()
		{
		}
	}
}
