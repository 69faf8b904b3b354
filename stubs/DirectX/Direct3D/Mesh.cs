// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
using System;

namespace Microsoft.DirectX.Direct3D
{
	/// <summary>
	/// A mesh: a plain holder of the vertex and index data that a model's geometry fills in. Nothing
	/// draws it. Locking a buffer gives a copy of the data last set.
	/// </summary>
	public class Mesh
	{
		private int numberFaces;
		private int numberVertices;
		private Array vertexData;
		private Array indexData;

		public Mesh(int numFaces, int numVertices, MeshFlags options, VertexFormats vertexFormat, Device device)
		{
			numberFaces = numFaces;
			numberVertices = numVertices;
		}

		public int NumberFaces
		{
			get { return numberFaces; }
		}

		public int NumberVertices
		{
			get { return numberVertices; }
		}

		public void SetVertexBufferData(object data, LockFlags flags)
		{
			vertexData = (Array)((Array)data).Clone();
		}

		public void SetIndexBufferData(object data, LockFlags flags)
		{
			indexData = (Array)((Array)data).Clone();
		}

		public Array LockVertexBuffer(Type typeVertex, LockFlags flags, params int[] ranks)
		{
			return copyOf(vertexData, typeVertex, ranks);
		}

		public Array LockIndexBuffer(Type typeIndex, LockFlags flags, params int[] ranks)
		{
			return copyOf(indexData, typeIndex, ranks);
		}

		public void Dispose()
		{
			vertexData = null;
			indexData = null;
		}

		/// <summary>The first ranks[0] elements of the data, as an array of the given type.</summary>
		private static Array copyOf(Array data, Type type, int[] ranks)
		{
			if(data == null)
			{
				throw new InvalidCallException();
			}
			Array copy = Array.CreateInstance(type, ranks.Length > 0 ? ranks[0] : data.Length);
			Array.Copy(data, copy, Math.Min(data.Length, copy.Length));
			return copy;
		}
	}
}
