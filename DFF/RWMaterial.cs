namespace DFF
{
    /// <summary>
    /// The materials of a geometry. Unknown holds one Int32 per material as the list stores it,
    /// and MaterialPos is the next slot a read material goes into.
    /// </summary>
    public class RWMaterialList
    {
        int materialCount;
        int[] unknown;
        RWMaterial[] materials;
        int materialPos;

        public RWMaterialList(int materialCount)
        {
            this.materialCount = materialCount;
            unknown = new int[materialCount];
            materials = new RWMaterial[materialCount];
        }

        public int MaterialCount { get { return materialCount; } }
        public int[] Unknown { get { return unknown; } }
        public RWMaterial[] Materials { get { return materials; } }
        public int MaterialPos { get { return materialPos; } set { materialPos = value; } }
    }

    /// <summary>
    /// A material, built from its section's ten Int32 values (the Data header and the material
    /// record), and the texture read after it.
    /// </summary>
    public class RWMaterial
    {
        RWTexture texture;

        public RWMaterial(int dataType, int dataSize, int dataVersion, int flags, int color, int unused, int textured, int ambient, int specular, int diffuse)
        {
        }

        public RWTexture Texture { get { return texture; } set { texture = value; } }
    }

    /// <summary>
    /// A texture reference: Strings[0] is the texture name, Strings[1] the mask name.
    /// </summary>
    public class RWTexture
    {
        RWString[] strings = new RWString[2];
        RWExtension extension;

        public RWTexture(short filterFlags, short unknown)
        {
        }

        public RWString[] Strings { get { return strings; } }
        public RWExtension Extension { get { return extension; } set { extension = value; } }
    }

    public class RWString
    {
        string value;

        public RWString(string value)
        {
            this.value = value;
        }

        public string Value { get { return value; } }
    }

    /// <summary>
    /// The material split header: its flags, the number of splits and the total index count.
    /// </summary>
    public class RWMaterialSplit
    {
        int splitCount;
        RWMaterialSplitInfo[] splitInfo;

        public RWMaterialSplit(int flags, int splitCount, int indexCount)
        {
            this.splitCount = splitCount;
            splitInfo = new RWMaterialSplitInfo[splitCount];
        }

        public int SplitCount { get { return splitCount; } }
        public RWMaterialSplitInfo[] SplitInfo { get { return splitInfo; } }
    }

    /// <summary>
    /// One split: the file gives the number of vertex indices first, then the material index.
    /// </summary>
    public class RWMaterialSplitInfo
    {
        int indexCount;
        int materialIndex;
        int[] vertex;

        public RWMaterialSplitInfo(int indexCount, int materialIndex)
        {
            this.indexCount = indexCount;
            this.materialIndex = materialIndex;
            vertex = new int[indexCount];
        }

        public int MaterialIndex { get { return materialIndex; } }
        public int IndexCount { get { return indexCount; } }
        public int[] Vertex { get { return vertex; } }
    }

    /// <summary>
    /// Maps a subset of the mesh to a material index.
    /// </summary>
    public class SubsetMap
    {
        public SubsetMap(int subset, int materialIndex)
        {
        }
    }
}
