/*
 * Builds model files in memory as nested sections and loads them through DFFModel. Each section is
 * a 12-byte header (type, body length, version) followed by its body. GeometryData builds a
 * geometry body whose optional parts follow flag bits. Model wraps such a body in a clump holding
 * frames, a geometry list, an atomic and extensions. Load parses the bytes from a temporary file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace DFF.Tests
{
    /// <summary>Builds small model files section by section, and loads them.</summary>
    static class ModelFile
    {
        public const int FileVersion = 0x1803FFFF;
        public static readonly float[] Corners = { 0, 0, 0, 1, 0, 0, 1, 1, 0, 0, 1, 0 };

        public static byte[] Section(int type, params byte[][] body) { return Section(type, FileVersion, body); }

        public static byte[] Section(int type, int version, params byte[][] body)
        {
            // The length in the header counts only the body, so Section(3) with no body is 12
            // bytes with length 0.
            byte[] data = body.SelectMany(b => b).ToArray();
            return Ints(type, data.Length, version).Concat(data).ToArray();
        }

        /// <summary>
        /// BitConverter writes values in the machine's byte order.
        /// </summary>
        public static byte[] Ints(params int[] values) { return values.SelectMany(BitConverter.GetBytes).ToArray(); }
        public static byte[] Shorts(params short[] values) { return values.SelectMany(BitConverter.GetBytes).ToArray(); }
        public static byte[] Floats(params float[] values) { return values.SelectMany(BitConverter.GetBytes).ToArray(); }
        /// <summary>
        /// Pads with one to four zero bytes to a multiple of four, so the text always ends in at
        /// least one zero byte: "ab" gets two (4 bytes) and "root" gets four (8 bytes).
        /// </summary>
        static byte[] Text(string text) { return Encoding.ASCII.GetBytes(text + "\0\0\0\0".Substring(text.Length % 4)); }

        /// <summary>
        /// The Data of a geometry with the given flags: a unit square of four vertices and two
        /// triangles (0,1,2 with material 0 and 0,2,3 with material 1), normals all (0,0,1).
        /// </summary>
        public static byte[] GeometryData(short flags, byte[] lighting = null, byte[] beforeColours = null)
        {
            List<byte[]> parts = new List<byte[]> { Shorts(flags, 1), Ints(2, 4, 1), lighting ?? new byte[0] };
            // Flag bit 8 adds the given bytes, then 16 bytes of 200, four for each of the four
            // vertices.
            if ((flags & 8) == 8)
                parts.AddRange(new[] { beforeColours ?? new byte[0], Enumerable.Repeat((byte)200, 16).ToArray() });
            // Flag bit 4 adds one coordinate pair per vertex.
            if ((flags & 4) == 4)
                parts.Add(Floats(0, 0, 1, 0, 1, 1, 0, 1));
            // Faces as stored: second vertex, first vertex, material, third vertex.
            parts.AddRange(new[] { Shorts(1, 0, 0, 2, 2, 0, 1, 3), Floats(0.5f, 0.5f, 0, 1), Ints(1, 1), Floats(Corners) });
            // Flag bit 16 adds a (0,0,1) normal per vertex after the positions. By the stored
            // order, 1,0,0,2 reads as triangle 0,1,2 with material 0, and 2,0,1,3 as triangle
            // 0,2,3 with material 1.
            if ((flags & 16) == 16)
                parts.Add(Floats(0, 0, 1, 0, 0, 1, 0, 0, 1, 0, 0, 1));
            return parts.SelectMany(b => b).ToArray();
        }

        /// <summary>
        /// A clump of one frame (with a name extension), one geometry with two textured materials
        /// and a split of two subsets, and an atomic.
        /// </summary>
        public static byte[] Model(byte[] geometryData, int geometryVersion = FileVersion, int clumpVersion = FileVersion, byte[] clumpExtra = null)
        {
            // The version arguments let a test change the clump and geometry headers separately.
            // clumpExtra replaces the two zero ints after the clump's count.
            return Section(16,
                Section(1, clumpVersion, Ints(1), clumpExtra ?? Ints(0, 0)),
                Section(14, Section(1, Ints(1, 1, 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0, -1, 0)), Section(3, Section(0x253F2FE, Text("root")))),
                Section(26, Section(1, Ints(1)),
                    Section(15, Section(1, geometryVersion, geometryData),
                        Section(8, Section(1, Ints(2, -1, -1)), Material("wall", "wall_a"), Material("roof", "roof_a")),
                        Section(3, Section(1294, Ints(0, 2, 6, 3, 0, 0, 1, 2, 3, 1, 0, 2, 3))))),
                Section(20, Section(1, Ints(0, 0, 5, 0)), Section(3)),
                Section(3));
        }

        static byte[] Material(string texture, string mask)
        {
            return Section(7, Section(1, Ints(0, -1, 0, 1, 0, 0, 0)),
                Section(6, Section(1, Shorts(0x1106, 0)), Section(2, Text(texture)), Section(2, Text(mask)), Section(3)),
                Section(3));
        }

        public static DFFModel Load(byte[] data)
        {
            string path = Path.GetTempFileName();
            // The finally deletes the temporary file even when loadFile throws.
            try
            {
                File.WriteAllBytes(path, data);
                DFFModel model = new DFFModel(path, 0);
                model.loadFile();
                return model;
            }
            finally
            {
                File.Delete(path);
            }
        }
    }
}
