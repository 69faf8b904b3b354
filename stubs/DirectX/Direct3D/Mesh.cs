// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>
	/// A mesh: a plain holder of the vertex and index data that a model's geometry fills in. Nothing
	/// draws it.
	/// </summary>
	public class Mesh
	{
	}
}
