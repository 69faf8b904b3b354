/*
 * Reads a binary model file made of nested sections and builds an RWClump from them: a frame list,
 * a geometry list and, for each geometry, its material list, materials, textures and material
 * split. readHeader runs a single loop that reads one section header at a time and hands it to
 * parseSection. Each parse method consumes its body and then calls readHeader again, which only
 * asks the running loop for another pass, so nesting does not grow the call stack. Data sections
 * are decoded by the type of the header read just before them. Material, texture and split data
 * attach to the geometry selected by geometryPos.
 */
using System;
using System.IO;
using Microsoft.DirectX.Direct3D;
using CommonTools;
using TXD;

using Microsoft.DirectX;

namespace DFF
{
    /// <summary>
    /// Reads all sections during loadFile, keeps the resulting clump, and can build a Direct3D mesh
    /// per geometry once loaded.
    /// </summary>
    public class DFFModel : IDisposable
    {
        /// <summary>
        /// Header is the section being parsed. PreviousHeader is the one before it, which tells
        /// parseData what a Data section belongs to.
        /// </summary>
        private SectionHeader Header;
        private SectionHeader PreviousHeader;

        private RWClump clump;

        private System.IO.BinaryReader br;

        private CommonTools.CommonTools commonTools = new CommonTools.CommonTools();

        /// <summary>
        /// Stored and exposed through Offset. loadFile itself opens the file and reads from the
        /// start of the stream.
        /// </summary>
        long offset = 0;

        string file = "";

        /// <summary>
        /// Index of the geometry currently being filled. It starts at -1, so the first Geometry
        /// data section moves it to 0.
        /// </summary>
        int geometryPos = -1;

        /// <summary>
        /// Set by every readHeader call to request one more pass of the running loop.
        /// </summary>
        private bool sectionPending;

        /// <summary>
        /// True while the loop in readHeader is active, so nested calls return instead of starting
        /// a second loop.
        /// </summary>
        private bool readingSections;

        public DFFModel(string file, long offset)
        {
            this.file = file;
            this.offset = offset;
        }

        /// <summary>
        /// Parses the whole file in one call and always closes the reader, even when parsing
        /// throws. Any exception from parsing propagates to the caller rather than turning into a
        /// false result.
        /// </summary>
        public bool loadFile()
        {
            br = new BinaryReader(File.OpenRead(file));
            try
            {
                readHeader();
            }
            finally
            {
                br.Close();
            }
            return true;
        }

        private void readHeader()
        {
            // Setting the flag before the guard is what lets a nested call from a parse method
            // continue the outer loop.
            sectionPending = true;
            if (readingSections)
            {
                return;
            }
            readingSections = true;
            try
            {
                // The loop ends when a parse method returns without calling readHeader. This
                // happens for section types 0 and 39056126, and for a Data section whose previous
                // type parseData does not handle.
                while (sectionPending)
                {
                    sectionPending = false;
                    // Methods that read inline String or Extension headers overwrite Header. The
                    // next PreviousHeader is then that inline header, not the enclosing section.
                    PreviousHeader = Header;
                    // A clean end of stream after a complete section ends parsing without error.
                    if (br.BaseStream.Position == br.BaseStream.Length)
                    {
                        break;
                    }
                    // Three Int32 values. The inline header reads elsewhere show that the first
                    // one is the section type.
                    Header = new SectionHeader(br.ReadInt32(), br.ReadInt32(), br.ReadInt32());
                    parseSection();
                }
            }
            finally
            {
                // Resetting both flags in finally leaves the object ready for another readHeader
                // after an exception.
                readingSections = false;
                sectionPending = false;
            }
        }

        /// <summary>
        /// Throws before allocating an array when count records of elementSize bytes cannot fit in
        /// the bytes left. The product is computed as long, so it cannot overflow. Example: 1000
        /// frames at 56 bytes need 56000 bytes. Zero or negative counts pass unchecked.
        /// </summary>
        private void ensureAvailable(long count, int elementSize)
        {
            if (count > 0 && count * elementSize > br.BaseStream.Length - br.BaseStream.Position)
            {
                throw new EndOfStreamException();
            }
        }

        /// <summary>
        /// Reads at most the bytes left in the stream, so a size field larger than the file returns
        /// a shorter array instead of failing. A negative count still reaches ReadBytes, which
        /// throws.
        /// </summary>
        private byte[] readSectionBytes(int count)
        {
            long remaining = Math.Max(0L, br.BaseStream.Length - br.BaseStream.Position);
            return br.ReadBytes((int)Math.Min(count, remaining));
        }

        private void parseSection()
        {
            // Container sections only call readHeader, so their first child is read next.
            // Leaf-like sections consume their own bytes.
            switch (Header.SectionType)
            {
                case ((int)SectionTypes.Data):
                    parseData();
                    break;
                case ((int)SectionTypes.Extension):
                    parseExtension();
                    break;
                case ((int)SectionTypes.Texture):
                    parseTexture();
                    break;
                case ((int)SectionTypes.Material):
                    parseMaterial();
                    break;
                case ((int)SectionTypes.MaterialList):
                    parseMaterialList();
                    break;
                case ((int)SectionTypes.FrameList):
                    parseFrameList();
                    break;
                case ((int)SectionTypes.Geometry):
                    parseGeometry();
                    break;
                case ((int)SectionTypes.Clump):
                    parseClump();
                    break;
                case ((int)SectionTypes.Atomic):
                    parseAtomic();
                    break;
                case ((int)SectionTypes.GeometryList):
                    parseGeometryList();
                    break;
                // This type is handled by parseMaterialSplit below.
                case 1294:
                    parseMaterialSplit();
                    break;
                case 0:
                case 39056126:
                    break;
                // Any other type is skipped by its declared size.
                default:
                    parseUnused();
                    break;
            }
        }

        private void parseData()
        {
            // Dispatch uses the type before this Data section. Clump, FrameList, Geometry,
            // MaterialList, Texture, Atomic and GeometryList all call readHeader straight away, so
            // their Data child follows their header. Other previous types end the loop.
            switch (PreviousHeader.SectionType)
            {
                case ((int)SectionTypes.Texture):
                    parseTextureData();
                    break;
                case ((int)SectionTypes.MaterialList):
                    parseMaterialListData();
                    break;
                case ((int)SectionTypes.FrameList):
                    parseFrameListData();
                    break;
                case ((int)SectionTypes.Geometry):
                    // Advanced before parsing, so each Geometry data section fills the next slot
                    // of the geometry list.
                    geometryPos += 1;
                    parseGeometryData();
                    break;
                case ((int)SectionTypes.Clump):
                    parseClumpData();
                    break;
                case ((int)SectionTypes.Atomic):
                    parseAtomicData();
                    break;
                case ((int)SectionTypes.GeometryList):
                    parseGeometryListData();
                    break;
            }
        }

        private void parseClump()
        {
            readHeader();
        }

        /// <summary>
        /// Must run before any other data parser, since all of them store into clump.
        /// </summary>
        private void parseClumpData()
        {
            clump = new RWClump(br.ReadInt32());
            // For these version values the clump data has 8 more bytes after the first Int32,
            // which are skipped.
            if (Header.VersionNumber == (int)GameTypeEnum.GTAVC || Header.VersionNumber == (int)GameTypeEnum.SA || Header.VersionNumber == 0x1C02000A)
            {
                br.BaseStream.Position += 8;
            }
            readHeader();
        }

        private void parseFrameList()
        {
            readHeader();
        }

        /// <summary>
        /// Each frame record is 56 bytes: four triples of Int32 converted to float Vector3, then
        /// the parent frame and a trailing Int32.
        /// </summary>
        private void parseFrameListData()
        {
            int frameCount = br.ReadInt32();
            ensureAvailable(frameCount, 56);
            clump.FrameList = new RWFrameList(frameCount);
            int i = 0;
            for (i = 0; i < clump.FrameList.FrameCount; i += 1)
            {
                clump.FrameList.FramesData[i] = new RWFrameListData();
                clump.FrameList.FramesData[i].RotationalMatrixOne = new Microsoft.DirectX.Vector3(br.ReadInt32(), br.ReadInt32(), br.ReadInt32());
                clump.FrameList.FramesData[i].RotationalMatrixTwo = new Microsoft.DirectX.Vector3(br.ReadInt32(), br.ReadInt32(), br.ReadInt32());
                clump.FrameList.FramesData[i].RotationalMatrixThree = new Microsoft.DirectX.Vector3(br.ReadInt32(), br.ReadInt32(), br.ReadInt32());
                clump.FrameList.FramesData[i].CoordinatesOffset = new Microsoft.DirectX.Vector3(br.ReadInt32(), br.ReadInt32(), br.ReadInt32());
                clump.FrameList.FramesData[i].ParentFrame = br.ReadInt32();
                clump.FrameList.FramesData[i].Unknown = br.ReadInt32();
            }
            // Up to one inline Extension per frame follows the records. Its body is kept raw. The
            // loop stops early at the first 4 bytes that are not the Extension type.
            for (i = 0; i < clump.FrameList.FrameCount; i += 1)
            {
                if (br.ReadInt32() == ((int)SectionTypes.Extension))
                {
                    Header = new SectionHeader(((int)SectionTypes.Extension), br.ReadInt32(), br.ReadInt32());
                    clump.FrameList.Extensions[i] = new RWExtension(readSectionBytes(Header.SectionSize));
                }
                else
                {
                    // Rewinds the type value just peeked, so the loop in readHeader reads it again
                    // as a normal header.
                    br.BaseStream.Position -= 4;
                    break;
                }
            }
            readHeader();
        }

        private void parseGeometryList()
        {
            readHeader();
        }

        /// <summary>
        /// Only allocates the list. Each geometry is filled later by its own Geometry data section,
        /// using geometryPos as the slot.
        /// </summary>
        private void parseGeometryListData()
        {
            int geometryCount = br.ReadInt32();
            ensureAvailable(geometryCount, 12);
            clump.GeometryList = new RWGeometryList(geometryCount);
            readHeader();
        }

        /// <summary>
        /// The body layout depends on the header version and on flag bits. Bit 8 adds per-vertex
        /// colors, bit 4 adds texture coordinates and bit 16 adds normals. Faces, bounds and
        /// positions are always read.
        /// </summary>
        private void parseGeometryData()
        {
            if (Header.SectionSize < 0)
            {
                throw new InvalidDataException();
            }
            // The end of the section is fixed before reading, so the position can be reset there
            // whatever the flags led the code to consume.
            long Streamend = br.BaseStream.Position + Header.SectionSize;
            clump.GeometryList.Geometry[geometryPos] = new RWGeometry(br.ReadInt16(), br.ReadInt16(), br.ReadInt32(), br.ReadInt32(), br.ReadInt32());
            // Only for version value 4099 does the body carry three extra Int32 values for
            // ambient, diffuse and specular.
            if (Header.VersionNumber == 4099)
            {
                clump.GeometryList.Geometry[geometryPos].Ambient = br.ReadInt32();
                clump.GeometryList.Geometry[geometryPos].Diffuse = br.ReadInt32();
                clump.GeometryList.Geometry[geometryPos].Specular = br.ReadInt32();
            }
            int i = 0;
            if ((clump.GeometryList.Geometry[geometryPos].Flags & 8) == 8)
            {
                ensureAvailable(clump.GeometryList.Geometry[geometryPos].VertexCount, 4);
                clump.GeometryList.Geometry[geometryPos].ColoringInfo = new RWGeometryColorInfo[clump.GeometryList.Geometry[geometryPos].VertexCount];
                // For these two versions, 12 bytes sit between the header fields and the colors.
                // The check is repeated after skipping them, since they reduce what is left.
                if (Header.VersionNumber == (int)GameTypeEnum.GTA3 || Header.VersionNumber == (int)GameTypeEnum.GTA3HD)
                {
                    br.BaseStream.Position += 12;
                }
                ensureAvailable(clump.GeometryList.Geometry[geometryPos].VertexCount, 4);
                for (i = 0; i < clump.GeometryList.Geometry[geometryPos].VertexCount; i += 1)
                {
                    // Four bytes per vertex, one per channel, passed in file order.
                    clump.GeometryList.Geometry[geometryPos].ColoringInfo[i] = new RWGeometryColorInfo(br.ReadByte(), br.ReadByte(), br.ReadByte(), br.ReadByte());
                }
            }
            if ((clump.GeometryList.Geometry[geometryPos].Flags & 4) == 4)
            {
                ensureAvailable(clump.GeometryList.Geometry[geometryPos].VertexCount, 8);
                clump.GeometryList.Geometry[geometryPos].MappingInfo = new RWGeometryMappingInfo[clump.GeometryList.Geometry[geometryPos].VertexCount];
                for (i = 0; i < clump.GeometryList.Geometry[geometryPos].VertexCount; i += 1)
                {
                    clump.GeometryList.Geometry[geometryPos].MappingInfo[i] = new RWGeometryMappingInfo(br.ReadSingle(), br.ReadSingle());
                }
            }
            // Each face is four Int16 values, 8 bytes. Positions below are three floats, 12 bytes
            // each.
            ensureAvailable(clump.GeometryList.Geometry[geometryPos].TriangleCount, 8);
            clump.GeometryList.Geometry[geometryPos].FaceInfo = new RWGeometryFaceInfo[clump.GeometryList.Geometry[geometryPos].TriangleCount];
            for (i = 0; i < clump.GeometryList.Geometry[geometryPos].TriangleCount; i += 1)
            {
                clump.GeometryList.Geometry[geometryPos].FaceInfo[i] = new RWGeometryFaceInfo(br.ReadInt16(), br.ReadInt16(), br.ReadInt16(), br.ReadInt16());
            }
            // Four floats followed by two Int32 values, 24 bytes in all.
            clump.GeometryList.Geometry[geometryPos].BoundingInfo = new RWGeometryBoundingInfo(br.ReadSingle(), br.ReadSingle(), br.ReadSingle(), br.ReadSingle(), br.ReadInt32(), br.ReadInt32());
            ensureAvailable(clump.GeometryList.Geometry[geometryPos].VertexCount, 12);
            clump.GeometryList.Geometry[geometryPos].VertexInfo = new RWGeometryVertexInfo[clump.GeometryList.Geometry[geometryPos].VertexCount];
            for (i = 0; i < clump.GeometryList.Geometry[geometryPos].VertexCount; i += 1)
            {
                clump.GeometryList.Geometry[geometryPos].VertexInfo[i] = new RWGeometryVertexInfo(br.ReadSingle(), br.ReadSingle(), br.ReadSingle());
            }
            if ((clump.GeometryList.Geometry[geometryPos].Flags & 16) == 16)
            {
                ensureAvailable(clump.GeometryList.Geometry[geometryPos].VertexCount, 12);
                clump.GeometryList.Geometry[geometryPos].NormalInfo = new RWGeometryNormalInfo[clump.GeometryList.Geometry[geometryPos].VertexCount];
                for (i = 0; i < clump.GeometryList.Geometry[geometryPos].VertexCount; i += 1)
                {
                    clump.GeometryList.Geometry[geometryPos].NormalInfo[i] = new RWGeometryNormalInfo(br.ReadSingle(), br.ReadSingle(), br.ReadSingle());
                }
            }
            // Seeks to the declared end, which skips trailing bytes not parsed above or rewinds if
            // the reads went past it.
            if (br.BaseStream.Position != Streamend)
            {
                br.BaseStream.Position = Streamend;
            }
            readHeader();
        }

        private void parseGeometry()
        {
            readHeader();
        }

        /// <summary>
        /// Requires that a Geometry data section has already set geometryPos. Stores one Int32 per
        /// material, and parseMaterial later fills Materials in order.
        /// </summary>
        private void parseMaterialListData()
        {
            int materialCount = br.ReadInt32();
            ensureAvailable(materialCount, 4);
            clump.GeometryList.Geometry[geometryPos].MaterialList = new RWMaterialList(materialCount);
            for (int i = 0; i < clump.GeometryList.Geometry[geometryPos].MaterialList.MaterialCount; i += 1)
            {
                clump.GeometryList.Geometry[geometryPos].MaterialList.Unknown[i] = br.ReadInt32();
            }
            readHeader();
        }

        private void parseMaterialList()
        {
            readHeader();
        }

        /// <summary>
        /// The split header is three Int32 values. Each split then gives a count and a material
        /// index, followed by that many Int32 vertex indices.
        /// </summary>
        private void parseMaterialSplit()
        {
            clump.GeometryList.Geometry[geometryPos].MaterialSplit = new RWMaterialSplit(br.ReadInt32(), br.ReadInt32(), br.ReadInt32());
            ensureAvailable(clump.GeometryList.Geometry[geometryPos].MaterialSplit.SplitCount, 8);
            clump.GeometryList.Geometry[geometryPos].Subsetmap = new SubsetMap[clump.GeometryList.Geometry[geometryPos].MaterialSplit.SplitCount];
            int i = 0;
            for (int k = 0; k < clump.GeometryList.Geometry[geometryPos].MaterialSplit.SplitCount; k += 1)
            {
                clump.GeometryList.Geometry[geometryPos].MaterialSplit.SplitInfo[k] = new RWMaterialSplitInfo(br.ReadInt32(), br.ReadInt32());
                clump.GeometryList.Geometry[geometryPos].Subsetmap[k] = new SubsetMap(k, clump.GeometryList.Geometry[geometryPos].MaterialSplit.SplitInfo[k].MaterialIndex);
                // IndexCount is the number of indices that follow, 4 bytes each.
                ensureAvailable(clump.GeometryList.Geometry[geometryPos].MaterialSplit.SplitInfo[k].IndexCount, 4);
                for (i = 0; i < clump.GeometryList.Geometry[geometryPos].MaterialSplit.SplitInfo[k].IndexCount; i += 1)
                {
                    clump.GeometryList.Geometry[geometryPos].MaterialSplit.SplitInfo[k].Vertex[i] = br.ReadInt32();
                }
            }
            readHeader();
        }

        /// <summary>
        /// The Material section body is read inline as ten Int32 values, 40 bytes. The material
        /// goes into slot MaterialPos, then MaterialPos moves on, so texture data can address it as
        /// MaterialPos - 1.
        /// </summary>
        private void parseMaterial()
        {
            clump.GeometryList.Geometry[geometryPos].MaterialList.Materials[clump.GeometryList.Geometry[geometryPos].MaterialList.MaterialPos]
                = new RWMaterial(br.ReadInt32(), br.ReadInt32(), br.ReadInt32(), br.ReadInt32(), br.ReadInt32(), br.ReadInt32(), br.ReadInt32(), br.ReadInt32(), br.ReadInt32(), br.ReadInt32());
            clump.GeometryList.Geometry[geometryPos].MaterialList.MaterialPos += 1;
            readHeader();
        }

        /// <summary>
        /// Attaches to the most recent material. After two Int16 fields, it accepts an optional
        /// String section, a second String only if the first was present, and then an optional
        /// Extension only if both were present.
        /// </summary>
        private void parseTextureData()
        {
            //texture
            clump.GeometryList.Geometry[geometryPos].MaterialList.Materials[clump.GeometryList.Geometry[geometryPos].MaterialList.MaterialPos - 1].Texture = new RWTexture(br.ReadInt16(), br.ReadInt16());
            // Each check peeks four bytes and rewinds them on a mismatch, so the section that is
            // there is read normally by readHeader.
            if (br.ReadInt32() == ((int)SectionTypes.String))
            {
                Header = new SectionHeader(((int)SectionTypes.String), br.ReadInt32(), br.ReadInt32());
                // The String body is bounded by its size, converted to text and cut at its first
                // null.
                clump.GeometryList.Geometry[geometryPos].MaterialList.Materials[clump.GeometryList.Geometry[geometryPos].MaterialList.MaterialPos - 1].Texture.Strings[0] =
                    new RWString(commonTools.getNullTerminatedString(commonTools.getStringFromBytes(readSectionBytes(Header.SectionSize))));
                if (br.ReadInt32() == ((int)SectionTypes.String))
                {
                    Header = new SectionHeader(((int)SectionTypes.String), br.ReadInt32(), br.ReadInt32());
                    clump.GeometryList.Geometry[geometryPos].MaterialList.Materials[clump.GeometryList.Geometry[geometryPos].MaterialList.MaterialPos - 1].Texture.Strings[1] =
                        new RWString(commonTools.getNullTerminatedString(commonTools.getStringFromBytes(readSectionBytes(Header.SectionSize))));
                    if (br.ReadInt32() == ((int)SectionTypes.Extension))
                    {
                        Header = new SectionHeader(((int)SectionTypes.Extension), br.ReadInt32(), br.ReadInt32());
                        clump.GeometryList.Geometry[geometryPos].MaterialList.Materials[clump.GeometryList.Geometry[geometryPos].MaterialList.MaterialPos - 1].Texture.Extension =
                            new RWExtension(readSectionBytes(Header.SectionSize));
                    }
                    else
                    {
                        br.BaseStream.Position -= 4;
                    }
                }
                else
                {
                    br.BaseStream.Position -= 4;
                }
            }
            else
            {
                br.BaseStream.Position -= 4;
            }
            readHeader();
        }

        private void parseTexture()
        {
            readHeader();
        }

        /// <summary>
        /// Four Int32 values stored as the clump's single atomic. A later Atomic data section
        /// replaces it.
        /// </summary>
        private void parseAtomicData()
        {
            clump.Atomic = new RWAtomic(br.ReadInt32(), br.ReadInt32(), br.ReadInt32(), br.ReadInt32());
            readHeader();
        }

        private void parseAtomic()
        {
            readHeader();
        }

        private void parseExtension()
        {
            readHeader();
        }

        /// <summary>
        /// Rejects a negative size, which would otherwise move the stream backwards and could
        /// reread the same section in a loop.
        /// </summary>
        private void parseUnused()
        {
            if (Header.SectionSize < 0)
            {
                throw new InvalidDataException();
            }
            br.BaseStream.Position += Header.SectionSize;
            readHeader();
        }

        /// <summary>
        /// Only releases references and the clump. The reader is already closed by loadFile.
        /// </summary>
        public void Dispose()
        {
            Header = null;
            PreviousHeader = null;
            commonTools = null;
            if (clump != null)
            {
                clump.Dispose();
            }
        }

        public RWClump Clump
        {
            get { return clump; }
            set { clump = value; }
        }

        public long Offset
        {
            get { return offset; }
            set { offset = value; }
        }

        public string FilePath
        {
            get { return file; }
            set { file = value; }
        }

        /// <summary>
        /// index selects a geometry from the loaded list, so loadFile must have run and the index
        /// must be below the geometry count.
        /// </summary>
        public void createModel(int index, Microsoft.DirectX.Direct3D.Device device)
        {
                clump.GeometryList.Geometry[index].createModel(device);
        }

        /// <summary>
        /// Returns the Model property of that geometry, which createModel builds for the device.
        /// </summary>
        public Mesh getModel(int index)
        {
            return clump.GeometryList.Geometry[index].Model;
        }

    }

    /// <summary>
    /// Holds one 56-byte frame record as parseFrameListData reads it. The four vectors and the two
    /// integers keep file order.
    /// </summary>
    public class RWFrameListData
    {
        Microsoft.DirectX.Vector3 rotMatrixOne;
        Microsoft.DirectX.Vector3 rotMatrixTwo;
        Microsoft.DirectX.Vector3 rotMatrixThree;
        Microsoft.DirectX.Vector3 cordsOffset;
        int parentFrame;
        int unknown;

        public RWFrameListData()
        {
        }

        public Microsoft.DirectX.Vector3 RotationalMatrixOne
        {
            get { return rotMatrixOne; }
            set { rotMatrixOne = value; }
        }

        public Microsoft.DirectX.Vector3 RotationalMatrixTwo
        {
            get { return rotMatrixTwo; }
            set { rotMatrixTwo = value; }
        }

        public Microsoft.DirectX.Vector3 RotationalMatrixThree
        {
            get { return rotMatrixThree; }
            set { rotMatrixThree = value; }
        }

        public Microsoft.DirectX.Vector3 CoordinatesOffset
        {
            get { return cordsOffset; }
            set { cordsOffset = value; }
        }

        public int ParentFrame
        {
            get { return parentFrame; }
            set { parentFrame = value; }
        }

        public int Unknown
        {
            get { return unknown; }
            set { unknown = value; }
        }
    }
}
