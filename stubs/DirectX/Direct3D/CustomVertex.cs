// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Ready-made vertex layouts.</summary>
	public sealed class CustomVertex
	{
		/// <summary>A vertex with a position, a normal and one pair of texture coordinates.</summary>
		public struct PositionNormalTextured
		{
			public const VertexFormats Format = VertexFormats.Position | VertexFormats.Normal | VertexFormats.Texture1;

			public float X;
			public float Y;
			public float Z;
			public float Nx;
			public float Ny;
			public float Nz;
			public float Tu;
			public float Tv;

			public PositionNormalTextured(Vector3 pos, Vector3 nor, float u, float v)
			{
				X = pos.X;
				Y = pos.Y;
				Z = pos.Z;
				Nx = nor.X;
				Ny = nor.Y;
				Nz = nor.Z;
				Tu = u;
				Tv = v;
			}
		}
	}
}
