namespace DFF
{
    /// <summary>
    /// The type numbers of the sections of a model file.
    /// </summary>
    public enum SectionTypes
    {
        Data = 1,
        String = 2,
        Extension = 3,
        Texture = 6,
        Material = 7,
        MaterialList = 8,
        FrameList = 14,
        Geometry = 15,
        Clump = 16,
        Atomic = 20,
        GeometryList = 26
    }

    /// <summary>
    /// The root of a model: its frames, its geometries and the atomic that joins them.
    /// </summary>
    public class RWClump
    {
        RWFrameList frameList;
        RWGeometryList geometryList;
        RWAtomic atomic;

        public RWClump(int atomicCount)
        {
        }

        public RWFrameList FrameList { get { return frameList; } set { frameList = value; } }
        public RWGeometryList GeometryList { get { return geometryList; } set { geometryList = value; } }
        public RWAtomic Atomic { get { return atomic; } set { atomic = value; } }

        /// <summary>
        /// Releases the meshes built for the geometries and drops the parts of the model.
        /// </summary>
        public void Dispose()
        {
            if (geometryList != null)
            {
                foreach (RWGeometry geometry in geometryList.Geometry)
                {
                    if (geometry != null && geometry.Model != null)
                    {
                        geometry.Model.Dispose();
                        geometry.Model = null;
                    }
                }
            }
            frameList = null;
            geometryList = null;
            atomic = null;
        }
    }

    public class RWFrameList
    {
        int frameCount;
        RWFrameListData[] framesData;
        RWExtension[] extensions;

        public RWFrameList(int frameCount)
        {
            this.frameCount = frameCount;
            framesData = new RWFrameListData[frameCount];
            extensions = new RWExtension[frameCount];
        }

        public int FrameCount { get { return frameCount; } }
        public RWFrameListData[] FramesData { get { return framesData; } }
        public RWExtension[] Extensions { get { return extensions; } }
    }

    /// <summary>
    /// An extension section. Its bytes are read whole and not looked into.
    /// </summary>
    public class RWExtension
    {
        public RWExtension(byte[] data)
        {
        }
    }

    public class RWGeometryList
    {
        RWGeometry[] geometry;

        public RWGeometryList(int geometryCount)
        {
            geometry = new RWGeometry[geometryCount];
        }

        public RWGeometry[] Geometry { get { return geometry; } }
    }

    /// <summary>
    /// Joins a frame and a geometry.
    /// </summary>
    public class RWAtomic
    {
        public RWAtomic(int frameIndex, int geometryIndex, int flags, int unused)
        {
        }
    }
}
