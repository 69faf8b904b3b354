/*
 * Builds model files in memory with the ModelFile helpers, loads them and checks what the reader
 * makes of them. The checks cover the clump's frames, geometry, materials, material split and
 * atomic, then the bytes that only some clump and geometry versions carry. They also expect
 * exceptions for cut-short files and negative sizes. The last test builds a Direct3D mesh from the
 * geometry and disposes the model. The static constructor calls XDisplay.Hold once, before any
 * test of the class runs.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.DirectX.Direct3D;
using Xunit;
using static DFF.Tests.ModelFile;

namespace DFF.Tests
{
    public class ModelTests
    {
        static ModelTests()
        {
            XDisplay.Hold();
        }

        /// <summary>
        /// Flattens the vertices to X, Y, Z in vertex order, so four vertices give 12 floats that
        /// compare directly with Corners.
        /// </summary>
        static float[] Positions(RWGeometry geometry)
        {
            return geometry.VertexInfo.SelectMany(v => new[] { v.X, v.Y, v.Z }).ToArray();
        }

        [Fact]
        public void LoadsFramesGeometryMaterialsSplitAndAtomic()
        {
            // Load returns the model, and only its clump is checked here; 0x1E is the geometry
            // flag value this test reads back normals and mapping under.
            RWClump clump = Load(Model(GeometryData(0x1E))).Clump;

            Assert.Equal(1, clump.FrameList.FrameCount);
            // The only frame's parent index reads back as -1.
            Assert.Equal(-1, clump.FrameList.FramesData[0].ParentFrame);
            Assert.NotNull(clump.FrameList.Extensions[0]);
            RWGeometry geometry = Assert.Single(clump.GeometryList.Geometry);
            Assert.Equal(4, geometry.ColoringInfo.Length);
            // The third vertex's mapping is expected to be (1, 1).
            Assert.Equal(new[] { 1f, 1f }, new[] { geometry.MappingInfo[2].U, geometry.MappingInfo[2].V });
            // The second face uses vertices 0, 2 and 3, the same indices the second split lists
            // below.
            Assert.Equal(new short[] { 0, 2, 3 }, new[] { geometry.FaceInfo[1].Vertex1, geometry.FaceInfo[1].Vertex2, geometry.FaceInfo[1].Vertex3 });
            // The normals block is read into NormalInfo and leaves the positions as they were.
            Assert.Equal(Corners, Positions(geometry));
            Assert.All(geometry.NormalInfo, n => Assert.Equal(new[] { 0f, 0f, 1f }, new[] { n.X, n.Y, n.Z }));

            // The material list's leading ints hold one -1 per material, two here.
            Assert.Equal(new[] { -1, -1 }, geometry.MaterialList.Unknown);
            // Each material's texture holds two strings, texture name then mask name, so two
            // materials flatten to four names in this order.
            Assert.Equal(new[] { "wall", "wall_a", "roof", "roof_a" },
                geometry.MaterialList.Materials.SelectMany(m => m.Texture.Strings.Select(s => s.Value)));
            Assert.NotNull(geometry.MaterialList.Materials[1].Texture.Extension);
            Assert.Equal(2, geometry.MaterialSplit.SplitCount);
            // Split 1 points at material 1 and holds the three indices of the second face.
            RWMaterialSplitInfo split = geometry.MaterialSplit.SplitInfo[1];
            Assert.Equal(1, split.MaterialIndex);
            Assert.Equal(3, split.IndexCount);
            Assert.Equal(new[] { 0, 2, 3 }, split.Vertex);
            // The subset map has one entry for each of the two splits in this model.
            Assert.Equal(2, geometry.Subsetmap.Length);
            Assert.NotNull(clump.Atomic);
        }

        // Clump and geometry versions that carry bytes of their own: the 8 bytes after the clump's
        // count, the three lighting values (version 4099) and the 12 bytes before the colours.
        [Theory]
        [InlineData(0x0800FFFF, 0, 0x0800FFFF, false, 12)]
        [InlineData(0x1003FFFF, 8, 4099, true, 0)]
        public void VersionBranchesReadTheirOwnBytes(int clumpVersion, int clumpExtra, int geometryVersion, bool lighting, int beforeColours)
        {
            // Row one has no clump extra, no lighting and 12 zero bytes before the colours. Row
            // two has 8 clump bytes and lighting 7, 8, 9, with nothing before the colours.
            byte[] data = Model(GeometryData(0x0E, lighting ? Ints(7, 8, 9) : null, new byte[beforeColours]),
                geometryVersion, clumpVersion, new byte[clumpExtra]);

            RWGeometry geometry = Load(data).Clump.GeometryList.Geometry[0];

            // Without the lighting block, Ambient, Diffuse and Specular are expected to stay 0.
            Assert.Equal(lighting ? new[] { 7, 8, 9 } : new[] { 0, 0, 0 }, new[] { geometry.Ambient, geometry.Diffuse, geometry.Specular });
            // These later reads shift if a branch takes too few or too many bytes, so a wrong
            // mapping, a wrong position or a wrong mask name shows that the reader lost its place.
            Assert.Equal(1f, geometry.MappingInfo[2].V);
            Assert.Equal(Corners, Positions(geometry));
            Assert.Equal("roof_a", geometry.MaterialList.Materials[1].Texture.Strings[1].Value);
        }

        [Fact]
        public void BrokenFilesFail()
        {
            // A clump header holding one struct of three ints; each case below appends its broken
            // section after it.
            byte[] clump = Section(16, Section(1, Ints(1, 0, 0)));
            // A header cut short inside its 12 bytes.
            Assert.Throws<EndOfStreamException>(() => Load(clump.Concat(Ints(14, 0)).ToArray()));
            // More frames than the rest of the file holds.
            Assert.Throws<EndOfStreamException>(() => Load(clump.Concat(Section(14, Section(1, Ints(1000)))).ToArray()));
            // A negative size, on an unknown section and on a geometry's Data.
            Assert.Throws<InvalidDataException>(() => Load(clump.Concat(Ints(0x116, -4, FileVersion)).ToArray()));
            // The geometry list claims one geometry, an empty geometry section follows, and then a
            // Data header whose size is -1.
            Assert.Throws<InvalidDataException>(() => Load(clump.Concat(Section(26, Section(1, Ints(1)), Section(15))).Concat(Ints(1, -1, FileVersion)).ToArray()));
        }

        // The mesh holds a vertex per geometry vertex (normal and mapping where the flags give them)
        // and three indices per face; disposing the model drops its parts.
        [Theory]
        [InlineData(0x1E, 1f)]
        [InlineData(0x02, 0f)]
        public void BuildsGetsAndDisposesTheMesh(short flags, float mapped)
        {
            DFFModel model = Load(Model(GeometryData(flags)));
            PresentParameters presentParams = new PresentParameters();
            presentParams.Windowed = true;
            // The device is windowed on a new Control with software vertex processing, and mesh 0
            // is built on it.
            model.createModel(0, new Device(0, DeviceType.Hardware, new Control(), CreateFlags.SoftwareVertexProcessing, presentParams));

            Mesh mesh = model.getModel(0);
            Assert.Equal(2, mesh.NumberFaces);
            // Locks the vertex buffer as PositionNormalTextured, with one element per mesh vertex.
            CustomVertex.PositionNormalTextured[] vertices = (CustomVertex.PositionNormalTextured[])mesh.LockVertexBuffer(
                typeof(CustomVertex.PositionNormalTextured), LockFlags.None, mesh.NumberVertices);
            Assert.Equal(Corners, vertices.SelectMany(v => new[] { v.X, v.Y, v.Z }));
            // With flags 0x1E the third vertex is expected to carry normal (0, 0, 1) and UV (1,
            // 1); with 0x02 all five values are expected to be 0.
            Assert.Equal(new[] { 0f, 0f, mapped, mapped, mapped }, new[] { vertices[2].Nx, vertices[2].Ny, vertices[2].Nz, vertices[2].Tu, vertices[2].Tv });
            // Two faces give 6 shorts: (0, 1, 2) and (0, 2, 3).
            Assert.Equal(new short[] { 0, 1, 2, 0, 2, 3 }, mesh.LockIndexBuffer(typeof(short), LockFlags.None, mesh.NumberFaces * 3).Cast<short>());

            model.Dispose();
            // After Dispose the clump no longer holds its geometry list.
            Assert.Null(model.Clump.GeometryList);
        }
    }
}
