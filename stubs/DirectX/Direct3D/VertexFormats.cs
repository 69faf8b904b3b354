// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
using System;

namespace Microsoft.DirectX.Direct3D
{
	/// <summary>The parts each vertex of a buffer holds.</summary>
	[Flags]
	public enum VertexFormats
	{
		Position = 0x002,
		Normal = 0x010,
		Texture1 = 0x100
	}
}
