/*
 * Holds one geometry as its setters fill it and turns it into a Direct3D mesh. The constructor
 * takes only the header counts; the blocks (positions, normals, texture coordinates, faces,
 * colours, materials, splits) arrive afterwards as arrays indexed by vertex or by face.
 * createModel reads VertexInfo, NormalInfo, MappingInfo and FaceInfo and keeps the result in
 * Model, which RWClump.Dispose releases and sets to null. createModel therefore has to run after
 * the blocks it reads are set.
 */
using Microsoft.DirectX;
using Microsoft.DirectX.Direct3D;

namespace DFF
{
    /// <summary>
    /// One geometry: its header values, the per-vertex and per-face blocks, its materials and
    /// splits, and the mesh createModel builds from them.
    /// </summary>
    public class RWGeometry
    {
        short flags;
        short unknown;
        /// <summary>
        /// triangleCount and vertexCount size the arrays createModel builds, so FaceInfo needs at
        /// least triangleCount entries and VertexInfo, and NormalInfo or MappingInfo when present,
        /// at least vertexCount.
        /// </summary>
        int triangleCount;
        int vertexCount;
        int morphTargetCount;
        int ambient;
        int diffuse;
        int specular;
        RWGeometryColorInfo[] coloringInfo;
        RWGeometryMappingInfo[] mappingInfo;
        RWGeometryFaceInfo[] faceInfo;
        RWGeometryBoundingInfo boundingInfo;
        RWGeometryVertexInfo[] vertexInfo;
        RWGeometryNormalInfo[] normalInfo;
        RWMaterialList materialList;
        RWMaterialSplit materialSplit;
        SubsetMap[] subsetmap;
        /// <summary>
        /// Null until createModel runs; RWClump.Dispose disposes it and clears it through the Model
        /// setter.
        /// </summary>
        Mesh model;

        /// <summary>
        /// Only the header values are set here; every block stays null and ambient, diffuse and
        /// specular stay 0 until their setters are called.
        /// </summary>
        public RWGeometry(short flags, short unknown, int triangleCount, int vertexCount, int morphTargetCount)
        {
            this.flags = flags;
            this.unknown = unknown;
            this.triangleCount = triangleCount;
            this.vertexCount = vertexCount;
            this.morphTargetCount = morphTargetCount;
        }

        /// <summary>
        /// Builds a mesh with one vertex per geometry vertex (its normal and mapping where the file
        /// holds them, else zero) and three indices per face.
        /// </summary>
        public void createModel(Device device)
        {
            // One mesh vertex per geometry vertex at the same index, so the face indices can point
            // straight into this array.
            CustomVertex.PositionNormalTextured[] vertices = new CustomVertex.PositionNormalTextured[vertexCount];
            for (int i = 0; i < vertexCount; i += 1)
            {
                // A geometry without a normal block gets (0,0,0) for every vertex instead of
                // failing on the null array.
                Vector3 normal = normalInfo == null ? new Vector3(0, 0, 0) : new Vector3(normalInfo[i].X, normalInfo[i].Y, normalInfo[i].Z);
                vertices[i] = new CustomVertex.PositionNormalTextured(new Vector3(vertexInfo[i].X, vertexInfo[i].Y, vertexInfo[i].Z), normal,
                    mappingInfo == null ? 0 : mappingInfo[i].U, mappingInfo == null ? 0 : mappingInfo[i].V);
            }
            // Three 16-bit indices per triangle, e.g. 2 triangles give 6 entries; 16 bits matches
            // a Mesh created without MeshFlags.Use32Bit.
            short[] indices = new short[triangleCount * 3];
            for (int i = 0; i < triangleCount; i += 1)
            {
                // Face i fills indices 3i to 3i+2, e.g. face 1 fills 3, 4 and 5; a face stored in
                // the file as (a, b, material, c) lands here as b, a, c.
                indices[i * 3] = faceInfo[i].Vertex1;
                indices[i * 3 + 1] = faceInfo[i].Vertex2;
                indices[i * 3 + 2] = faceInfo[i].Vertex3;
            }
            // The managed pool keeps a system-memory copy, so the mesh outlives a device reset;
            // the format has to match the vertex type passed to SetVertexBufferData.
            model = new Mesh(triangleCount, vertexCount, MeshFlags.Managed, CustomVertex.PositionNormalTextured.Format, device);
            model.SetVertexBufferData(vertices, LockFlags.None);
            model.SetIndexBufferData(indices, LockFlags.None);
        }

        /// <summary>
        /// The header values have no setters, so the counts stay as constructed and in step with
        /// the loops in createModel.
        /// </summary>
        public short Flags { get { return flags; } }
        public short Unknown { get { return unknown; } }
        public int TriangleCount { get { return triangleCount; } }
        public int VertexCount { get { return vertexCount; } }
        public int MorphTargetCount { get { return morphTargetCount; } }
        public int Ambient { get { return ambient; } set { ambient = value; } }
        public int Diffuse { get { return diffuse; } set { diffuse = value; } }
        public int Specular { get { return specular; } set { specular = value; } }
        public RWGeometryColorInfo[] ColoringInfo { get { return coloringInfo; } set { coloringInfo = value; } }
        public RWGeometryMappingInfo[] MappingInfo { get { return mappingInfo; } set { mappingInfo = value; } }
        public RWGeometryFaceInfo[] FaceInfo { get { return faceInfo; } set { faceInfo = value; } }
        public RWGeometryBoundingInfo BoundingInfo { get { return boundingInfo; } set { boundingInfo = value; } }
        public RWGeometryVertexInfo[] VertexInfo { get { return vertexInfo; } set { vertexInfo = value; } }
        public RWGeometryNormalInfo[] NormalInfo { get { return normalInfo; } set { normalInfo = value; } }
        public RWMaterialList MaterialList { get { return materialList; } set { materialList = value; } }
        public RWMaterialSplit MaterialSplit { get { return materialSplit; } set { materialSplit = value; } }
        public SubsetMap[] Subsetmap { get { return subsetmap; } set { subsetmap = value; } }
        public Mesh Model { get { return model; } set { model = value; } }
    }

    /// <summary>
    /// A vertex colour, one byte each of red, green, blue and alpha.
    /// </summary>
    public class RWGeometryColorInfo
    {
        public RWGeometryColorInfo(byte red, byte green, byte blue, byte alpha)
        {
        }
    }

    /// <summary>
    /// The texture coordinates of a vertex.
    /// </summary>
    public class RWGeometryMappingInfo
    {
        float u;
        float v;

        public RWGeometryMappingInfo(float u, float v)
        {
            this.u = u;
            this.v = v;
        }

        /// <summary>
        /// createModel reads these for vertex i and uses 0 for both when MappingInfo is null.
        /// </summary>
        public float U { get { return u; } }
        public float V { get { return v; } }
    }

    /// <summary>
    /// A triangle as the file stores it: the second vertex, the first, the material, the third.
    /// </summary>
    public class RWGeometryFaceInfo
    {
        short vertex1;
        short vertex2;
        short vertex3;

        public RWGeometryFaceInfo(short vertex2, short vertex1, short materialIndex, short vertex3)
        {
            this.vertex1 = vertex1;
            this.vertex2 = vertex2;
            this.vertex3 = vertex3;
        }

        public short Vertex1 { get { return vertex1; } }
        public short Vertex2 { get { return vertex2; } }
        public short Vertex3 { get { return vertex3; } }
    }

    /// <summary>
    /// The bounding sphere (centre and radius) and whether the geometry has positions and normals.
    /// </summary>
    public class RWGeometryBoundingInfo
    {
        public RWGeometryBoundingInfo(float x, float y, float z, float radius, int hasPositions, int hasNormals)
        {
        }
    }

    /// <summary>
    /// The position of vertex i; createModel copies X, Y and Z into the mesh vertex of the same
    /// index.
    /// </summary>
    public class RWGeometryVertexInfo
    {
        float x;
        float y;
        float z;

        public RWGeometryVertexInfo(float x, float y, float z)
        {
            this.x = x;
            this.y = y;
            this.z = z;
        }

        public float X { get { return x; } }
        public float Y { get { return y; } }
        public float Z { get { return z; } }
    }

    /// <summary>
    /// The normal of vertex i, used by createModel only when NormalInfo is set.
    /// </summary>
    public class RWGeometryNormalInfo
    {
        float x;
        float y;
        float z;

        public RWGeometryNormalInfo(float x, float y, float z)
        {
            this.x = x;
            this.y = y;
            this.z = z;
        }

        public float X { get { return x; } }
        public float Y { get { return y; } }
        public float Z { get { return z; } }
    }
}
