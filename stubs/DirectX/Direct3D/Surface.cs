// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>One mip level of a texture, as handed out by Texture.GetSurfaceLevel.</summary>
	public class Surface
	{
		internal readonly Texture Texture;
		internal readonly int Level;

		internal Surface(Texture texture, int level)
		{
			Texture = texture;
			Level = level;
		}
	}
}
