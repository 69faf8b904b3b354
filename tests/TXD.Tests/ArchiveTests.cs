/*
 * Tests the texture-archive class against archives assembled byte by byte in the nested chunk
 * layout: a dictionary chunk with a count, native texture chunks each holding a data chunk and an
 * extension chunk, and a closing extension chunk. The same three textures (32-bit colour, a
 * block-compressed texture with two levels, and an 8-bit paletted texture) are written for each
 * game type. Tests load them, check the decoded properties and pixels, edit, add, merge or
 * convert, save, and reload or compare bytes. Pixels converts any level to ARGB integers so
 * results can be compared across formats, exactly or with Near's per-channel tolerance.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.DirectX.Direct3D;
using Xunit;

namespace TXD.Tests
{
	public class ArchiveTests : IDisposable
	{
		/// <summary>
		/// The enum values are cast to int because the tests pass game types as plain integers in
		/// InlineData and compare them with GameType.
		/// </summary>
		const int GTA3 = (int)GameTypeEnum.GTA3, VC = (int)GameTypeEnum.GTAVC, SA = (int)GameTypeEnum.SA;
		readonly string dir = Path.Combine(Path.GetTempPath(), "txdtests-" + Guid.NewGuid().ToString("N"));

		public ArchiveTests() { Directory.CreateDirectory(dir); }
		public void Dispose() { Directory.Delete(dir, true); }

		string PathOf(string name) { return Path.Combine(dir, name); }

		// --- an archive written byte by byte from the chunk layout ---

		static byte[] Chunk(int type, int version, params byte[][] parts)
		{
			byte[] body = parts.SelectMany(p => p).ToArray();
			// Each chunk is a 12-byte header (type, body length, version) followed by its parts
			// joined together. Nesting calls therefore fills in every parent's length from its
			// children.
			return BitConverter.GetBytes(type).Concat(BitConverter.GetBytes(body.Length)).Concat(BitConverter.GetBytes(version)).Concat(body).ToArray();
		}

		static byte[] Name(string text)
		{
			// A fixed 32-byte field, NUL-padded. Text longer than 32 bytes would make CopyTo
			// throw, and a name of exactly 32 characters leaves no NUL at all.
			byte[] field = new byte[32];
			Encoding.ASCII.GetBytes(text).CopyTo(field, 0);
			return field;
		}

		static byte[] Native(int version, string name, int raster, int alpha, int width, int height, byte depth, byte compression, byte[] palette, byte[] extension, params byte[][] levels)
		{
			MemoryStream ms = new MemoryStream();
			BinaryWriter bw = new BinaryWriter(ms);
			// The platform value is 9 for SA and 8 for the other games. Texture loads report it as
			// PlatformID.
			bw.Write(version == SA ? 9 : 8);
			// The block texture built here loads with wrap U 1 and wrap V 2, and
			// LoadsEveryTextureAndSavesTheSameBytes checks those values.
			bw.Write(new byte[] { 2, 0x21, 0, 0 });
			bw.Write(Name(name));
			bw.Write(Name(""));
			bw.Write(raster);
			bw.Write(alpha);
			bw.Write((short)width);
			bw.Write((short)height);
			// The level count comes from how many level arrays are passed. Each level is then
			// written with its byte length in front.
			bw.Write(new byte[] { depth, (byte)levels.Length, 4, compression });
			bw.Write(palette);
			foreach(byte[] level in levels)
			{
				bw.Write(level.Length);
				bw.Write(level);
			}
			// Type 0x15 wraps a data chunk (1) and an extension chunk (3), and the extension keeps
			// whatever bytes the caller passes.
			return Chunk(0x15, version, Chunk(1, version, ms.ToArray()), Chunk(3, version, extension));
		}

		static int Argb(int a, int r, int g, int b) { return (a << 24) | (r << 16) | (g << 8) | b; }

		// 4x2 32-bit pixels with alpha, as stored (B, G, R, A a pixel).
		static readonly int[] ColourPixels = Enumerable.Range(0, 8).Select(i => Argb(0x80 + i, i * 30, 255 - i * 30, 7)).ToArray();
		static readonly byte[] RedBlock = { 0x00, 0xF8, 0x1F, 0x00, 0, 0, 0, 0 };

		static int[] PaletteColours()
		{
			// There are 256 opaque colours, with entry 11 duplicated from entry 10. Two indices
			// then share one colour, and the merge test checks that both indices survive.
			int[] colours = Enumerable.Range(0, 256).Select(i => Argb(255, i, 255 - i, i / 2)).ToArray();
			colours[11] = colours[10];
			return colours;
		}

		static byte[] Archive(int version)
		{
			bool sa = version == SA;
			byte[] colour = new byte[32];
			Buffer.BlockCopy(ColourPixels, 0, colour, 0, 32);
			// The name field keeps bytes after its NUL, as some files do.
			byte[] name = Encoding.ASCII.GetBytes("colour\0xyz");
			byte[] first = Native(version, "colour", 0x0500, sa ? 21 : 1, 4, 2, 32, (byte)(sa ? 1 : 0), new byte[0], new byte[] { 1, 2, 3, 4 }, colour);
			// The name field starts 24 bytes in, after the outer and inner chunk headers, plus 8
			// bytes for the platform value and the four bytes after it. Overwriting it leaves
			// "xyz" after the NUL, and saving must reproduce those bytes.
			name.CopyTo(first, 24 + 8);
			// Each palette colour is stored as R, G, B, A bytes, unlike the B, G, R, A order of
			// the 32-bit pixels.
			byte[] palette = PaletteColours().SelectMany(c => new[] { (byte)(c >> 16), (byte)(c >> 8), (byte)c, (byte)(c >> 24) }).ToArray();
			// Sixteen indices fill the 4x4 texture. Index 8 is 200, which
			// LoadsEveryTextureAndSavesTheSameBytes checks, and 10 and 11 alternate.
			byte[] indices = { 0, 1, 2, 3, 10, 11, 11, 10, 200, 201, 202, 203, 255, 254, 253, 11 };
			return Chunk(0x16, version,
				Chunk(1, version, BitConverter.GetBytes((short)3), BitConverter.GetBytes((short)(sa ? 2 : 0))),
				first,
				Native(version, "block", 0x8200, sa ? 0x31545844 : 0, 8, 8, 16, (byte)(sa ? 8 : 1), new byte[0], new byte[0],
					RedBlock.Concat(RedBlock).Concat(RedBlock).Concat(RedBlock).ToArray(), RedBlock),
				Native(version, "paletted", 0x2500, sa ? 41 : 1, 4, 4, 8, (byte)(sa ? 1 : 0), palette, new byte[0], indices),
				Chunk(3, version));
		}

		TXDArchive Load(string file, long offset = 0)
		{
			TXDArchive archive = new TXDArchive(file);
			// The offset lets an archive be read from inside a larger file. DebugMessages becomes
			// the failure text when loading returns false.
			Assert.True(archive.loadFile(null, offset), archive.DebugMessages);
			return archive;
		}

		string WriteArchive(int version)
		{
			string file = PathOf(version + ".txd");
			File.WriteAllBytes(file, Archive(version));
			return file;
		}

		/// <summary>A level as 32-bit ARGB pixels, whatever the texture's format.</summary>
		static int[] Pixels(Texture texture, int level = 0)
		{
			SurfaceDescription d = texture.GetLevelDescription(level);
			Texture argb = new Texture(null, d.Width, d.Height, 1, Usage.None, Format.A8R8G8B8, Pool.Managed);
			// Copies one level unfiltered into a single-level A8R8G8B8 texture, so compressed and
			// paletted levels come back as plain ARGB integers.
			SurfaceLoader.FromSurface(argb.GetSurfaceLevel(0), texture.GetSurfaceLevel(level), Filter.None, 0);
			return (int[])argb.LockRectangle(typeof(int), 0, LockFlags.None);
		}

		static void Near(int expected, int actual, int tolerance = 24)
		{
			// Compares the four 8-bit channels separately, because lossy compression shifts each
			// channel a little rather than the whole value.
			for(int shift = 0; shift < 32; shift += 8)
			{
				Assert.True(Math.Abs(((actual >> shift) & 0xFF) - ((expected >> shift) & 0xFF)) <= tolerance, expected.ToString("X8") + " " + actual.ToString("X8"));
			}
		}

		[Theory]
		[InlineData(GTA3)]
		[InlineData(VC)]
		[InlineData(SA)]
		public void LoadsEveryTextureAndSavesTheSameBytes(int version)
		{
			byte[] bytes = Archive(version);
			string file = PathOf("inside.img");
			// Sixteen leading and forty trailing bytes surround the archive. Loading from offset
			// 16 must find its end from the chunk lengths and not from the file size.
			File.WriteAllBytes(file, new byte[16].Concat(bytes).Concat(new byte[40]).ToArray());
			TXDArchive archive = Load(file, 16);

			Assert.Equal(version, archive.GameType);
			Assert.Equal(3, archive.TextureCount);
			Assert.Equal(new[] { "colour", "block", "paletted" }, archive.Textures.Select(t => t.TextureName));
			// The paletted texture reports A8R8G8B8 because its indices are expanded through the
			// palette.
			Assert.Equal(new[] { Format.A8R8G8B8, Format.Dxt1, Format.A8R8G8B8 }, archive.Textures.Select(t => t.TextureFormat).ToArray());
			Assert.Equal(new[] { true, false, true }, archive.Textures.Select(t => t.UsingAlpha).ToArray());
			TXDTexture block = archive.Textures[1];
			Assert.Equal(new[] { 8, 8, 16, 2 }, new int[] { block.Width, block.Height, block.BytesPerPixel, block.MipMaps });
			// Level sizes are 32 bytes for the 8x8 level (four 8-byte blocks) and 8 bytes for the
			// 4x4 level (one block).
			Assert.Equal(new[] { 32, 8 }, block.MipMapSizes);
			Assert.Equal(new[] { 1, 2 }, new int[] { block.TextureWrapU, block.TextureWrapV });
			Assert.Equal(ColourPixels, Pixels(archive.Textures[0].TextureImage));
			Assert.All(Pixels(block.TextureImage, 1), p => Assert.Equal(unchecked((int)0xFFFF0000), p));
			Assert.Equal(256, archive.Textures[2].Palette.Length);
			Assert.Equal(PaletteColours()[200], Pixels(archive.Textures[2].TextureImage)[8]);

			archive.ArchiveFile = PathOf("saved.txd");
			Assert.True(archive.saveFile());
			// Saving must give back exactly the archive bytes, without the surrounding padding and
			// with the bytes after the name's NUL.
			Assert.Equal(bytes, File.ReadAllBytes(archive.ArchiveFile));
		}

		string WritePngs()
		{
			using(Bitmap colour = new Bitmap(8, 8))
			using(Bitmap alpha = new Bitmap(8, 8))
			{
				for(int y = 0; y < 8; y++)
				{
					for(int x = 0; x < 8; x++)
					{
						// Left half red and right half blue. The alpha image is white on the top
						// half and black on the bottom, so opacity follows y.
						colour.SetPixel(x, y, x < 4 ? Color.Red : Color.Blue);
						alpha.SetPixel(x, y, y < 4 ? Color.White : Color.Black);
					}
				}
				colour.Save(PathOf("wall.png"), ImageFormat.Png);
				alpha.Save(PathOf("wall_a.png"), ImageFormat.Png);
			}
			return PathOf("wall.png");
		}

		[Theory]
		[InlineData(GTA3, 1, Format.Dxt1, 0x8100, 1, 1)]
		[InlineData(GTA3, 3, Format.Dxt3, 0x8300, 3, 1)]
		[InlineData(GTA3, 0, Format.A8R8G8B8, 0x8500, 0, 1)]
		[InlineData(VC, 1, Format.Dxt1, 0x8100, 1, 1)]
		[InlineData(VC, 3, Format.Dxt3, 0x8300, 3, 1)]
		[InlineData(VC, 0, Format.A8R8G8B8, 0x8500, 0, 1)]
		[InlineData(SA, 1, Format.Dxt1, 0x8100, 9, 861165636)]
		[InlineData(SA, 3, Format.Dxt3, 0x8300, 9, 861165636)]
		[InlineData(SA, 0, Format.A8R8G8B8, 0x8500, 1, 861165636)]
		public void AddsAPngWithItsAlphaFile(int version, int compression, Format format, int raster, int dxtc, int alphaUsed)
		{
			TXDArchive archive = new TXDArchive(PathOf("new.txd"), 0, 0);
			archive.GameType = version;
			AddingTexture adding = new AddingTexture("wall", WritePngs(), "wall_a", PathOf("wall_a.png"), compression, true);
			adding.MipLevels = 3;
			Assert.True(archive.addTextures(new[] { adding }), archive.DebugMessages);
			Assert.Equal(1, archive.TextureCount);
			Assert.True(archive.saveFile());

			TXDTexture t = Load(archive.ArchiveFile).Textures.Single();
			Assert.Equal(new object[] { "wall", "wall_a", format, 8, 8, 3, version == SA ? 9 : 8 },
				new object[] { t.TextureName, t.AlphaName, t.TextureFormat, (int)t.Width, (int)t.Height, (int)t.MipMaps, t.PlatformID });
			// Compression argument 1 should give DXT1, 3 should give DXT3, and 0 should keep
			// A8R8G8B8. Each has its own expected raster and flag values, with separate ones for
			// SA.
			Assert.Equal(new[] { raster, dxtc, alphaUsed }, new[] { t.RasterFormat, t.DXTCNumber, t.AlphaUsed });
			int[] pixels = Pixels(t.TextureImage);
			Near(unchecked((int)0xFFFF0000), pixels[0]);
			// Pixel 63, the bottom-right, takes alpha 0 from the black half of the alpha image.
			// Pixel 7, the top-right, is blue.
			Assert.Equal(0, (pixels[63] >> 24) & 0xFF);
			Near(unchecked((int)0xFF0000FF), pixels[7]);
			int[] smallest = Pixels(t.TextureImage, 2);
			// Three levels run 8 → 4 → 2. In the 2x2 level, pixel 0 is top-left and opaque, and
			// pixel 2 is bottom-left and transparent.
			Assert.Equal(new[] { true, false }, new[] { smallest[0] >> 24 != 0, smallest[2] >> 24 != 0 });
		}

		[Fact]
		public void KeepsANameOfTheFullField()
		{
			TXDArchive archive = Load(WriteArchive(VC));
			// 32 characters fill the field with no terminating NUL, and they must still be read
			// back in full.
			archive.Textures[0].TextureName = "abcdefghijklmnopqrstuvwxyz012345";
			archive.Textures[0].AlphaName = "ABCDEFGHIJKLMNOPQRSTUVWXYZ012345";
			Assert.True(archive.saveFile());
			TXDTexture t = Load(archive.ArchiveFile).Textures[0];
			Assert.Equal(new[] { "abcdefghijklmnopqrstuvwxyz012345", "ABCDEFGHIJKLMNOPQRSTUVWXYZ012345" }, new[] { t.TextureName, t.AlphaName });
		}

		[Fact]
		public void ConvertingDxt3WithAlphaIntoSaWritesItsFlags()
		{
			TXDArchive archive = new TXDArchive(PathOf("gta3.txd"), 0, GTA3);
			Assert.True(archive.addTextures(new[] { new AddingTexture("tree", WritePngs(), "tree_a", PathOf("wall_a.png"), 3, true) }), archive.DebugMessages);
			Assert.True(archive.saveFile());
			TXDArchive converted = Load(archive.ArchiveFile);
			converted.GameType = SA;
			// The converted archive saves over the same path, so the reload below sees the SA
			// version.
			Assert.True(converted.saveFile());
			Assert.Equal(9, Load(archive.ArchiveFile).Textures[0].DXTCNumber);
		}

		[Fact]
		public void ExtractsToBmpAndPng()
		{
			TXDArchive archive = Load(WriteArchive(VC));
			foreach(ImageFileFormat format in new[] { ImageFileFormat.Bmp, ImageFileFormat.Png })
			{
				string file = PathOf("out." + format);
				Assert.True(archive.extractTexture(0, file, format));
				// Loading through a MemoryStream means the Bitmap does not open the file itself.
				using(Bitmap image = new Bitmap(new MemoryStream(File.ReadAllBytes(file))))
				{
					for(int i = 0; i < 8; i++)
					{
						// The alpha byte is compared only for PNG. For BMP the mask keeps just the
						// colour bytes.
						int mask = format == ImageFileFormat.Bmp ? 0xFFFFFF : -1;
						Assert.Equal(ColourPixels[i] & mask, image.GetPixel(i % 4, i / 4).ToArgb() & mask);
					}
				}
			}
		}

		[Fact]
		public void ReplacesInPlaceKeepingTheName()
		{
			TXDArchive archive = Load(WriteArchive(VC));
			// Empty names and no alpha file. The texture keeps its name "colour", and its size,
			// format and raster come from the new image and compression 1.
			Assert.True(archive.replaceTexture(new AddingTexture("", WritePngs(), "", "", 1, false), 0));
			archive.saveFile();

			TXDTexture t = Load(archive.ArchiveFile).Textures[0];
			Assert.Equal(new object[] { "colour", Format.Dxt1, 8, 1, 0, 1, 0x0200 },
				new object[] { t.TextureName, t.TextureFormat, (int)t.Width, (int)t.MipMaps, t.AlphaUsed, (int)t.DXTCNumber, t.RasterFormat });
			Near(unchecked((int)0xFF0000FF), Pixels(t.TextureImage)[7]);
		}

		[Fact]
		public void DeletesTextures()
		{
			TXDArchive archive = Load(WriteArchive(GTA3));
			archive.killArrayItems(new[] { 2, 0 });
			// The count is adjusted separately from removing the items, and the reload checks that
			// the two agree.
			archive.TextureCount -= 2;
			archive.saveFile();
			TXDArchive loaded = Load(archive.ArchiveFile);
			Assert.Equal(1, loaded.TextureCount);
			Assert.Equal("block", loaded.Textures.Single().TextureName);
		}

		[Fact]
		public void MergesArchivesIntoAnotherGameType()
		{
			TXDArchive sa = Load(WriteArchive(SA));
			TXDArchive output = new TXDArchive(PathOf("merged.txd"), 0, 0);
			output.GameType = GTA3;
			output.mergeArchive(sa);
			output.mergeArchive(Load(WriteArchive(VC)));
			// The VC archive holds the same three names. The saved bytes must equal a
			// three-texture archive, so its textures are not added, and the messages name at least
			// "colour".
			Assert.Contains("colour", output.DebugMessages);
			output.saveFile();

			// Each texture in the other layout, palette indices (also of two entries of one colour),
			// names and extensions kept: the same bytes as that archive written for this game type.
			Assert.Equal(Archive(GTA3), File.ReadAllBytes(output.ArchiveFile));
		}

		[Fact]
		public void CompressesEveryUncompressedTexture()
		{
			TXDArchive archive = Load(WriteArchive(SA));
			int[] before = Pixels(archive.Textures[2].TextureImage);
			archive.compressAll();
			archive.saveFile();

			TXDArchive loaded = Load(archive.ArchiveFile);
			// The two textures with alpha become DXT3 and the block texture stays DXT1. The
			// paletted texture loses its palette.
			Assert.Equal(new[] { Format.Dxt3, Format.Dxt1, Format.Dxt3 }, loaded.Textures.Select(t => t.TextureFormat).ToArray());
			Assert.Equal(new[] { 9, 8, 9 }, loaded.Textures.Select(t => (int)t.DXTCNumber));
			Assert.Null(loaded.Textures[2].Palette);
			int[] after = Pixels(loaded.Textures[2].TextureImage);
			for(int i = 0; i < 16; i++)
			{
				// Compression is lossy, so the paletted texture's 16 pixels are allowed twice the
				// default tolerance.
				Near(before[i], after[i], 48);
			}
		}

		[Fact]
		public void FlipsUpsideDownAndMirrored()
		{
			TXDArchive archive = Load(WriteArchive(VC));
			Texture image = archive.Textures[0].TextureImage;
			int[] down = Pixels(archive.flipTexture(image, 4, 2, true));
			int[] mirrored = Pixels(archive.flipTexture(image, 4, 2, false));
			// Flipping upside down swaps the two rows of four pixels. Mirroring reverses the order
			// within each row.
			Assert.Equal(ColourPixels.Skip(4).Concat(ColourPixels.Take(4)), down);
			Assert.Equal(new[] { 3, 2, 1, 0, 7, 6, 5, 4 }.Select(i => ColourPixels[i]), mirrored);
		}

		[Fact]
		public void ReportsWhatItCannotRead()
		{
			string junk = PathOf("junk.txd");
			File.WriteAllText(junk, "this is not a texture archive at all");
			TXDArchive archive = new TXDArchive(junk);
			Assert.False(archive.loadFile(null, 0));
			Assert.Empty(archive.Textures);
			Assert.NotEqual("", archive.DebugMessages);

			byte[] bytes = Archive(SA);
			// The SA archive cut short by 40 bytes must fail to load rather than yield partial
			// textures.
			File.WriteAllBytes(junk, bytes.Take(bytes.Length - 40).ToArray());
			Assert.False(archive.loadFile(null, 0));
			Assert.Empty(archive.Textures);

			// Adding a missing image fails, names that file in the messages, and leaves the
			// texture list empty.
			Assert.False(archive.addTextures(new[] { new AddingTexture("gone", PathOf("gone.png"), "", "", 1, false) }));
			Assert.Contains("gone", archive.DebugMessages);
			Assert.Empty(archive.Textures);
		}
	}
}
