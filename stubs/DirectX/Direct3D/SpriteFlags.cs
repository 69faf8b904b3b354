// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Flags for Sprite.Begin.</summary>
	public enum SpriteFlags
	{
		AlphaBlend = 16
	}
}
