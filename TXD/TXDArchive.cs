using System;
using System.Collections.Generic;
using System.IO;
using Microsoft.DirectX.Direct3D;

namespace TXD
{
	/// <summary>
	/// A texture archive: reads the texture dictionary at an offset in a file, edits its textures
	/// and writes it back in the layout of its GameType.
	/// The dictionary is a chunk (type, size, version stamp) of type 0x16 holding a struct chunk
	/// (texture count, device id), one texture native chunk (0x15) a texture and an extension
	/// chunk (0x03). A texture native holds a struct chunk and an extension chunk; its struct is:
	/// platform id, filter mode, wrap U and V (one nibble each), 2 bytes padding, name and alpha
	/// name (32 bytes each), raster format, alpha field, width, height, depth, mip count, raster
	/// type, compression, the palette of a paletted texture, then each level's size and bytes.
	/// Platform 8 (GTA3, GTA3HD, GTAVC) keeps 0/1 in the alpha field and the DXT number (1 or 3)
	/// as compression; platform 9 (SA) keeps a format value in the alpha field and flags as
	/// compression (1 alpha, 8 compressed).
	/// </summary>
	public class TXDArchive : IDisposable
	{
		#region Class Methods
			public TXDArchive(string archiveFile)
			{
				this.archiveFile = archiveFile;
			}

			/// <summary>A new empty archive of the given game type.</summary>
			public TXDArchive(string archiveFile, long offset, int gameType)
			{
				this.archiveFile = archiveFile;
				this.offset = offset;
				this.gameType = gameType;
			}

			/// <summary>
			/// Reads the dictionary at offset in ArchiveFile. Anything that is not a readable
			/// dictionary leaves no textures and says why in DebugMessages.
			/// </summary>
			public bool loadFile(Device device, long offset)
			{
				this.device = device;
				this.offset = offset;
				textures = new TXDTexture[0];
				textureCount = 0;
				extras.Clear();
				debugMessages = "";
				try
				{
					using(BinaryReader br = new BinaryReader(File.OpenRead(archiveFile)))
					{
						br.BaseStream.Position = offset;
						SectionHeader header = readHeader(br);
						if(header.SectionType != 0x16)
						{
							debugMessages = archiveFile + " is not a texture archive.";
							return false;
						}
						SectionHeader info = readHeader(br);
						short count = br.ReadInt16();
						deviceID = br.ReadInt16();
						br.BaseStream.Position += info.SectionSize - 4;
						TXDTexture[] read = new TXDTexture[count];
						for(int i = 0; i < count; i++)
						{
							read[i] = readTexture(br);
						}
						extension = br.ReadBytes(readHeader(br).SectionSize);
						gameType = loadedGameType = header.VersionNumber;
						textures = read;
						textureCount = count;
					}
					return true;
				}
				catch(Exception e)
				{
					extras.Clear();
					debugMessages = archiveFile + ": " + e.Message;
					return false;
				}
			}

			/// <summary>Writes the archive to ArchiveFile in the layout of its GameType.</summary>
			public bool saveFile()
			{
				try
				{
					List<byte[]> natives = new List<byte[]>();
					int size = 28 + extension.Length;
					foreach(TXDTexture texture in textures)
					{
						if(texture != null)
						{
							natives.Add(writeTexture(texture));
							size += 12 + natives[natives.Count - 1].Length;
						}
					}
					textureCount = (short)natives.Count;
					MemoryStream ms = new MemoryStream();
					BinaryWriter bw = new BinaryWriter(ms);
					writeHeader(bw, 0x16, size);
					writeHeader(bw, 0x01, 4);
					bw.Write(textureCount);
					bw.Write(gameType == loadedGameType ? deviceID : (short)(platformOf(gameType, 8) == 9 ? 2 : 0));
					foreach(byte[] native in natives)
					{
						writeHeader(bw, 0x15, native.Length);
						bw.Write(native);
					}
					writeHeader(bw, 0x03, extension.Length);
					bw.Write(extension);
					File.WriteAllBytes(archiveFile, ms.ToArray());
					return true;
				}
				catch(Exception e)
				{
					debugMessages = archiveFile + ": " + e.Message;
					return false;
				}
			}

			/// <summary>
			/// Appends each texture, built from its files as it asks. DebugMessages gets the number
			/// added and, for each one that failed, why.
			/// </summary>
			public bool addTextures(AddingTexture[] newTextures)
			{
				int added = 0;
				string failures = "";
				foreach(AddingTexture newTexture in newTextures)
				{
					try
					{
						TXDTexture texture = buildTexture(newTexture, newTexture.MipLevels);
						increaseTextureArray(1);
						textures[textures.Length - 1] = texture;
						textureCount++;
						added++;
					}
					catch(Exception e)
					{
						failures += "\r\n" + newTexture.TextureName + ": " + e.Message;
					}
				}
				debugMessages = added.ToString() + failures;
				return failures == "";
			}

			/// <summary>
			/// Rebuilds the texture at index from the files, keeping its names (where none are given),
			/// mip count, filter and wrap settings.
			/// </summary>
			public bool replaceTexture(AddingTexture newTexture, int index)
			{
				TXDTexture old = textures[index];
				try
				{
					TXDTexture texture = buildTexture(newTexture, old.MipMaps);
					texture.TextureName = newTexture.TextureName != "" ? newTexture.TextureName : old.TextureName;
					texture.AlphaName = newTexture.AlphaName != "" ? newTexture.AlphaName : old.AlphaName;
					texture.FilterFlags = old.FilterFlags;
					texture.TextureWrapU = old.TextureWrapU;
					texture.TextureWrapV = old.TextureWrapV;
					if(extras.ContainsKey(old))
					{
						extras[texture] = extras[old];
						extras.Remove(old);
					}
					textures[index] = texture;
					return true;
				}
				catch(Exception e)
				{
					debugMessages = newTexture.TextureFile + ": " + e.Message;
					return false;
				}
			}

			public bool extractTexture(int index, string file, ImageFileFormat format)
			{
				try
				{
					TextureLoader.Save(file, format, textures[index].TextureImage);
					return true;
				}
				catch(Exception e)
				{
					debugMessages = file + ": " + e.Message;
					return false;
				}
			}

			/// <summary>
			/// Sets the raster format and the compression field from the texture's format, its
			/// UsingAlpha and mip count (a palette and automatic mipmaps are kept). AlphaUsed is
			/// left as the caller set it.
			/// </summary>
			public void checkRasterFormat(int index)
			{
				TXDTexture texture = textures[index];
				// A 32-bit texture without an alpha byte that now uses alpha (add alpha, alpha used)
				// is kept with its alpha byte from here on.
				if(texture.UsingAlpha && texture.TextureFormat == Format.X8R8G8B8)
				{
					convertImage(texture, Format.A8R8G8B8);
				}
				setRasterFormat(texture);
			}

			/// <summary>Every level of the texture's image is converted into the format.</summary>
			private void convertImage(TXDTexture texture, Format format)
			{
				Texture image = new Texture(device, texture.Width, texture.Height, texture.MipMaps, Usage.None, format, Pool.Managed);
				for(int level = 0; level < texture.MipMaps; level++)
				{
					SurfaceLoader.FromSurface(image.GetSurfaceLevel(level), texture.TextureImage.GetSurfaceLevel(level), Filter.None, 0);
				}
				texture.TextureImage = image;
				texture.TextureFormat = format;
			}

			private static void setRasterFormat(TXDTexture texture)
			{
				int raster;
				switch(texture.TextureFormat)
				{
					case Format.Dxt1:
						raster = texture.UsingAlpha ? 0x0100 : 0x0200;
						break;
					case Format.Dxt3:
					case Format.A4R4G4B4:
						raster = 0x0300;
						break;
					case Format.A1R5G5B5:
						raster = 0x0100;
						break;
					case Format.R5G6B5:
						raster = 0x0200;
						break;
					default:
						raster = texture.UsingAlpha ? 0x0500 : 0x0600;
						break;
				}
				raster |= texture.RasterFormat & (texture.Palette != null ? 0x7000 : 0x1000);
				texture.RasterFormat = raster | (texture.MipMaps > 1 ? 0x8000 : 0);
				setCompression(texture);
			}

			/// <summary>Every texture not yet compressed becomes DXT3 with alpha, DXT1 without.</summary>
			public void compressAll()
			{
				for(int i = 0; i < textures.Length; i++)
				{
					TXDTexture texture = textures[i];
					if(texture == null || texture.TextureFormat == Format.Dxt1 || texture.TextureFormat == Format.Dxt3)
					{
						continue;
					}
					convertImage(texture, texture.UsingAlpha ? Format.Dxt3 : Format.Dxt1);
					texture.BytesPerPixel = 16;
					texture.Palette = null;
					setAlphaUsed(texture);
					setRasterFormat(texture);
					texture.MipMapSizes = levelSizes(texture.TextureImage, texture.MipMaps);
				}
			}

			/// <summary>
			/// Appends copies of the other archive's textures; a name this archive already holds is
			/// skipped and named in DebugMessages.
			/// </summary>
			public bool mergeArchive(TXDArchive archive)
			{
				if(device == null)
				{
					device = archive.device;
				}
				string skipped = "";
				foreach(TXDTexture texture in archive.Textures)
				{
					if(texture == null)
					{
						continue;
					}
					bool found = false;
					for(int i = 0; i < textures.Length; i++)
					{
						found |= textures[i] != null && textures[i].LowerTextureName == texture.LowerTextureName;
					}
					if(found)
					{
						skipped += " " + texture.TextureName;
						continue;
					}
					TXDTexture copy = new TXDTexture(texture, device);
					if(archive.extras.ContainsKey(texture))
					{
						extras[copy] = archive.extras[texture];
					}
					increaseTextureArray(1);
					textures[textures.Length - 1] = copy;
					textureCount++;
				}
				debugMessages = skipped == "" ? "" : "Skipped, already in the archive:" + skipped;
				return true;
			}

			/// <summary>Removes the textures at the indexes; TextureCount is left to the caller.</summary>
			public void killArrayItems(int[] indexes)
			{
				bool[] dead = new bool[textures.Length];
				foreach(int index in indexes)
				{
					dead[index] = true;
				}
				List<TXDTexture> kept = new List<TXDTexture>();
				for(int i = 0; i < textures.Length; i++)
				{
					if(!dead[i])
					{
						kept.Add(textures[i]);
					}
					else if(textures[i] != null)
					{
						extras.Remove(textures[i]);
					}
				}
				textures = kept.ToArray();
			}

			/// <summary>Adds amount empty places at the end; TextureCount is left to the caller.</summary>
			public void increaseTextureArray(int amount)
			{
				Array.Resize(ref textures, textures.Length + amount);
			}

			/// <summary>
			/// A new A8R8G8B8 texture of information's size with every mip level: the colour of
			/// texture and, as alpha, the brightness of the alpha image (opaque when alpha is null).
			/// </summary>
			public Texture generateTexture(Texture texture, Texture alpha, ImageInformation information)
			{
				Texture result = new Texture(device, information.Width, information.Height, 0, Usage.None, Format.A8R8G8B8, Pool.Managed);
				SurfaceLoader.FromSurface(result.GetSurfaceLevel(0), texture.GetSurfaceLevel(0), Filter.Linear, 0);
				int[] mask = null;
				if(alpha != null)
				{
					Texture grey = new Texture(device, information.Width, information.Height, 1, Usage.None, Format.A8R8G8B8, Pool.Managed);
					SurfaceLoader.FromSurface(grey.GetSurfaceLevel(0), alpha.GetSurfaceLevel(0), Filter.Linear, 0);
					mask = (int[])grey.LockRectangle(typeof(int), 0, LockFlags.None);
					grey.UnlockRectangle(0);
					grey.Dispose();
				}
				int[] pixels = (int[])result.LockRectangle(typeof(int), 0, LockFlags.None);
				for(int i = 0; i < pixels.Length; i++)
				{
					int a = mask == null ? 255 : (((mask[i] >> 16) & 0xFF) + ((mask[i] >> 8) & 0xFF) + (mask[i] & 0xFF)) / 3;
					pixels[i] = (pixels[i] & 0x00FFFFFF) | (a << 24);
				}
				result.UnlockRectangle(0);
				TextureLoader.FilterTexture(result, 0, Filter.Linear);
				return result;
			}

			/// <summary>A flipped copy of texture (every level, same format): upside down, or mirrored.</summary>
			public Texture flipTexture(Texture texture, int width, int height, bool vertically)
			{
				Texture flipped = new Texture(device, width, height, texture.LevelCount, Usage.None, texture.GetLevelDescription(0).Format, Pool.Managed);
				for(int level = 0; level < texture.LevelCount; level++)
				{
					int w = Math.Max(1, width >> level);
					int h = Math.Max(1, height >> level);
					Texture work = new Texture(device, w, h, 1, Usage.None, Format.A8R8G8B8, Pool.Managed);
					SurfaceLoader.FromSurface(work.GetSurfaceLevel(0), texture.GetSurfaceLevel(level), Filter.None, 0);
					int[] pixels = (int[])work.LockRectangle(typeof(int), 0, LockFlags.None);
					int[] source = (int[])pixels.Clone();
					for(int y = 0; y < h; y++)
					{
						for(int x = 0; x < w; x++)
						{
							pixels[y * w + x] = vertically ? source[(h - 1 - y) * w + x] : source[y * w + w - 1 - x];
						}
					}
					work.UnlockRectangle(0);
					SurfaceLoader.FromSurface(flipped.GetSurfaceLevel(level), work.GetSurfaceLevel(0), Filter.None, 0);
					work.Dispose();
				}
				return flipped;
			}

			public void Dispose()
			{
				foreach(TXDTexture texture in textures)
				{
					if(texture != null && texture.TextureImage != null)
					{
						texture.Dispose();
					}
				}
				extras.Clear();
			}

			private TXDTexture readTexture(BinaryReader br)
			{
				SectionHeader native = readHeader(br);
				if(native.SectionType != 0x15)
				{
					throw new InvalidDataException("a texture section was expected at " + (br.BaseStream.Position - 12) + ".");
				}
				long end = br.BaseStream.Position + native.SectionSize;
				SectionHeader data = readHeader(br);
				long dataEnd = br.BaseStream.Position + data.SectionSize;
				TXDTexture texture = new TXDTexture();
				TextureExtras extra = new TextureExtras();
				texture.PlatformID = br.ReadInt32();
				texture.FilterFlags = br.ReadByte();
				byte wrap = br.ReadByte();
				texture.TextureWrapU = (byte)(wrap & 0x0F);
				texture.TextureWrapV = (byte)(wrap >> 4);
				extra.Padding = br.ReadBytes(2);
				extra.Names = br.ReadBytes(64);
				texture.TextureName = nameAt(extra.Names, 0);
				texture.AlphaName = nameAt(extra.Names, 32);
				texture.RasterFormat = br.ReadInt32();
				texture.AlphaUsed = br.ReadInt32();
				texture.Width = br.ReadInt16();
				texture.Height = br.ReadInt16();
				texture.BytesPerPixel = br.ReadByte();
				texture.MipMaps = br.ReadByte();
				texture.AlwaysFour = br.ReadByte();
				texture.DXTCNumber = br.ReadByte();
				texture.UsingAlpha = texture.PlatformID == 9 ? (texture.DXTCNumber & 1) != 0 : texture.AlphaUsed != 0;
				texture.DataSize3 = native.SectionSize;
				if((texture.RasterFormat & 0x6000) != 0)
				{
					texture.Palette = new PaletteEntry[(texture.RasterFormat & 0x2000) != 0 ? 256 : 16];
					for(int i = 0; i < texture.Palette.Length; i++)
					{
						texture.Palette[i].Red = br.ReadByte();
						texture.Palette[i].Green = br.ReadByte();
						texture.Palette[i].Blue = br.ReadByte();
						texture.Palette[i].Flags = br.ReadByte();
					}
				}
				texture.MipMapSizes = new int[texture.MipMaps];
				byte[][] levels = new byte[texture.MipMaps][];
				for(int i = 0; i < levels.Length; i++)
				{
					texture.MipMapSizes[i] = br.ReadInt32();
					levels[i] = br.ReadBytes(texture.MipMapSizes[i]);
					if(levels[i].Length != texture.MipMapSizes[i])
					{
						throw new EndOfStreamException("the data of " + texture.TextureName + " is cut short.");
					}
				}
				texture.TextureFormat = formatOf(texture, levels.Length > 0 ? levels[0].Length : 0);
				texture.TextureImage = new Texture(device, texture.Width, texture.Height, texture.MipMaps, Usage.None, texture.TextureFormat, Pool.Managed);
				if(texture.Palette != null)
				{
					extra.Indices = levels;
					int[] colours = paletteColours(texture.Palette);
					for(int i = 0; i < levels.Length; i++)
					{
						int[] pixels = (int[])texture.TextureImage.LockRectangle(typeof(int), i, LockFlags.None);
						bool packed = levels[i].Length < pixels.Length;
						for(int p = 0; p < pixels.Length && (packed ? p / 2 : p) < levels[i].Length; p++)
						{
							pixels[p] = colours[(packed ? levels[i][p / 2] >> (4 * (p & 1)) : levels[i][p]) & (colours.Length - 1)];
						}
						texture.TextureImage.UnlockRectangle(i);
					}
				}
				else
				{
					for(int i = 0; i < levels.Length; i++)
					{
						byte[] bytes = (byte[])texture.TextureImage.LockRectangle(typeof(byte), i, LockFlags.None);
						Buffer.BlockCopy(levels[i], 0, bytes, 0, Math.Min(bytes.Length, levels[i].Length));
						texture.TextureImage.UnlockRectangle(i);
					}
				}
				br.BaseStream.Position = dataEnd;
				extra.Extension = br.BaseStream.Position < end ? br.ReadBytes(readHeader(br).SectionSize) : new byte[0];
				br.BaseStream.Position = end;
				extras[texture] = extra;
				return texture;
			}

			/// <summary>
			/// The format TextureImage keeps the texture in: a paletted texture's colours as 32-bit
			/// pixels, DXT1 or DXT3 by the size of a compressed first level, else the raster format.
			/// </summary>
			private static Format formatOf(TXDTexture texture, int firstLevelSize)
			{
				if(texture.Palette != null)
				{
					return (texture.RasterFormat & 0x0F00) == 0x0600 ? Format.X8R8G8B8 : Format.A8R8G8B8;
				}
				if(texture.PlatformID == 9 ? (texture.DXTCNumber & 8) != 0 : texture.DXTCNumber != 0)
				{
					return firstLevelSize >= ((texture.Width + 3) / 4) * ((texture.Height + 3) / 4) * 16 ? Format.Dxt3 : Format.Dxt1;
				}
				switch(texture.RasterFormat & 0x0F00)
				{
					case 0x0100:
						return Format.A1R5G5B5;
					case 0x0200:
						return Format.R5G6B5;
					case 0x0300:
						return Format.A4R4G4B4;
					case 0x0500:
						return Format.A8R8G8B8;
					case 0x0600:
						return Format.X8R8G8B8;
				}
				throw new InvalidDataException("the raster format " + texture.RasterFormat + " of " + texture.TextureName + " is not supported.");
			}

			/// <summary>The texture native's contents (struct and extension) in the archive's layout.</summary>
			private byte[] writeTexture(TXDTexture texture)
			{
				int platform = platformOf(gameType, texture.PlatformID);
				if(platform != texture.PlatformID)
				{
					texture.PlatformID = platform;
					texture.DXTCNumber = 0;
					setAlphaUsed(texture);
					setCompression(texture);
				}
				TextureExtras extra;
				if(!extras.TryGetValue(texture, out extra))
				{
					extra = new TextureExtras();
				}
				MemoryStream ms = new MemoryStream();
				BinaryWriter bw = new BinaryWriter(ms);
				bw.Write(texture.PlatformID);
				bw.Write((byte)texture.FilterFlags);
				bw.Write((byte)((texture.TextureWrapU & 0x0F) | (texture.TextureWrapV << 4)));
				bw.Write(extra.Padding);
				if(extra.Names != null && nameAt(extra.Names, 0) == texture.TextureName && nameAt(extra.Names, 32) == texture.AlphaName)
				{
					bw.Write(extra.Names);
				}
				else
				{
					bw.Write(nameBytes(texture.TextureName));
					bw.Write(nameBytes(texture.AlphaName));
				}
				bw.Write(texture.RasterFormat);
				bw.Write(texture.AlphaUsed);
				bw.Write(texture.Width);
				bw.Write(texture.Height);
				bw.Write(texture.BytesPerPixel);
				bw.Write(texture.MipMaps);
				bw.Write(texture.AlwaysFour);
				bw.Write(texture.DXTCNumber);
				if(texture.Palette != null)
				{
					foreach(PaletteEntry entry in texture.Palette)
					{
						bw.Write(new byte[] { entry.Red, entry.Green, entry.Blue, entry.Flags });
					}
				}
				texture.MipMapSizes = new int[texture.MipMaps];
				for(int i = 0; i < texture.MipMaps; i++)
				{
					byte[] level = texture.Palette != null ? paletteIndices(texture, i, extra) : (byte[])texture.TextureImage.LockRectangle(typeof(byte), i, LockFlags.None);
					if(texture.Palette == null)
					{
						texture.TextureImage.UnlockRectangle(i);
					}
					texture.MipMapSizes[i] = level.Length;
					bw.Write(level.Length);
					bw.Write(level);
				}
				int structSize = (int)ms.Length;
				writeHeader(bw, 0x03, extra.Extension.Length);
				bw.Write(extra.Extension);
				byte[] contents = new byte[12 + ms.Length];
				MemoryStream native = new MemoryStream(contents);
				writeHeader(new BinaryWriter(native), 0x01, structSize);
				ms.Position = 0;
				ms.CopyTo(native);
				texture.DataSize3 = contents.Length;
				return contents;
			}

			/// <summary>
			/// Level i of a paletted texture as palette indices: each pixel takes the index it was
			/// read with while that entry still has its colour, else the nearest entry.
			/// </summary>
			private byte[] paletteIndices(TXDTexture texture, int level, TextureExtras extra)
			{
				int[] pixels = (int[])texture.TextureImage.LockRectangle(typeof(int), level, LockFlags.None);
				texture.TextureImage.UnlockRectangle(level);
				int[] colours = paletteColours(texture.Palette);
				int mask = texture.TextureFormat == Format.X8R8G8B8 ? 0x00FFFFFF : -1;
				byte[] read = extra.Indices != null && level < extra.Indices.Length ? extra.Indices[level] : null;
				bool packed = texture.BytesPerPixel == 4;
				byte[] indices = new byte[packed ? (pixels.Length + 1) / 2 : pixels.Length];
				Dictionary<int, int> nearest = new Dictionary<int, int>();
				for(int p = 0; p < pixels.Length; p++)
				{
					int index = -1;
					if(read != null && (packed ? p / 2 : p) < read.Length)
					{
						index = (packed ? read[p / 2] >> (4 * (p & 1)) : read[p]) & (colours.Length - 1);
					}
					if(index < 0 || ((colours[index] ^ pixels[p]) & mask) != 0)
					{
						if(!nearest.TryGetValue(pixels[p] & mask, out index))
						{
							index = nearestColour(colours, pixels[p], mask);
							nearest[pixels[p] & mask] = index;
						}
					}
					indices[packed ? p / 2 : p] |= (byte)(packed ? index << (4 * (p & 1)) : index);
				}
				return indices;
			}

			private static int nearestColour(int[] colours, int pixel, int mask)
			{
				int best = 0;
				long bestDistance = long.MaxValue;
				for(int i = 0; i < colours.Length; i++)
				{
					long distance = 0;
					for(int shift = 0; shift < 32; shift += 8)
					{
						int d = (((colours[i] & mask) >> shift) & 0xFF) - (((pixel & mask) >> shift) & 0xFF);
						distance += d * d;
					}
					if(distance < bestDistance)
					{
						best = i;
						bestDistance = distance;
					}
				}
				return best;
			}

			private static int[] paletteColours(PaletteEntry[] palette)
			{
				int[] colours = new int[palette.Length];
				for(int i = 0; i < palette.Length; i++)
				{
					colours[i] = (palette[i].Flags << 24) | (palette[i].Red << 16) | (palette[i].Green << 8) | palette[i].Blue;
				}
				return colours;
			}

			/// <summary>
			/// A texture from an AddingTexture's files in the archive's layout: compression 1 is DXT1,
			/// 3 is DXT3, else 32-bit; mipLevels levels, as many as its size allows.
			/// </summary>
			private TXDTexture buildTexture(AddingTexture newTexture, int mipLevels)
			{
				Texture colour = TextureLoader.FromFile(device, newTexture.TextureFile);
				ImageInformation information = new ImageInformation();
				information.Width = colour.GetLevelDescription(0).Width;
				information.Height = colour.GetLevelDescription(0).Height;
				Texture alpha = newTexture.AlphaUsed ? TextureLoader.FromFile(device, newTexture.AlphaFile) : null;
				Texture joined = generateTexture(colour, alpha, information);
				colour.Dispose();
				if(alpha != null)
				{
					alpha.Dispose();
				}
				Format format = newTexture.Compression == 1 ? Format.Dxt1 : newTexture.Compression == 3 ? Format.Dxt3 : newTexture.AlphaUsed ? Format.A8R8G8B8 : Format.X8R8G8B8;
				int levels = Math.Max(1, Math.Min(mipLevels, joined.LevelCount));
				Texture image = new Texture(device, information.Width, information.Height, levels, Usage.None, format, Pool.Managed);
				for(int i = 0; i < levels; i++)
				{
					SurfaceLoader.FromSurface(image.GetSurfaceLevel(i), joined.GetSurfaceLevel(i), Filter.None, 0);
				}
				joined.Dispose();

				TXDTexture texture = new TXDTexture();
				texture.PlatformID = platformOf(gameType, 8);
				texture.FilterFlags = (short)(levels > 1 ? 6 : 2);
				texture.TextureWrapU = 1;
				texture.TextureWrapV = 1;
				texture.TextureName = newTexture.TextureName;
				texture.AlphaName = newTexture.AlphaName;
				texture.UsingAlpha = newTexture.AlphaUsed;
				texture.Width = (short)information.Width;
				texture.Height = (short)information.Height;
				texture.BytesPerPixel = (byte)(format == Format.Dxt1 || format == Format.Dxt3 ? 16 : 32);
				texture.MipMaps = (byte)levels;
				texture.AlwaysFour = 4;
				texture.TextureFormat = format;
				texture.TextureImage = image;
				texture.MipMapSizes = levelSizes(image, levels);
				setAlphaUsed(texture);
				setRasterFormat(texture);
				return texture;
			}

			/// <summary>The alpha field as the editor sets it: the DXT3 format value (SA, whatever the texture's format) or 1 with alpha, 0 without.</summary>
			private static void setAlphaUsed(TXDTexture texture)
			{
				texture.AlphaUsed = !texture.UsingAlpha ? 0 : texture.PlatformID == 9 ? (int)Format.Dxt3 : 1;
			}

			private static void setCompression(TXDTexture texture)
			{
				bool dxt = texture.TextureFormat == Format.Dxt1 || texture.TextureFormat == Format.Dxt3;
				if(texture.PlatformID == 9)
				{
					texture.DXTCNumber = (byte)((texture.DXTCNumber & 0xF6) | (texture.UsingAlpha ? 1 : 0) | (dxt ? 8 : 0));
				}
				else
				{
					texture.DXTCNumber = (byte)(texture.TextureFormat == Format.Dxt1 ? 1 : texture.TextureFormat == Format.Dxt3 ? 3 : 0);
				}
			}

			/// <summary>The platform id a game type's layout has; other stamps keep the texture's own.</summary>
			private static int platformOf(int gameType, int platform)
			{
				switch(gameType)
				{
					case (int)GameTypeEnum.GTA3:
					case (int)GameTypeEnum.GTA3HD:
					case (int)GameTypeEnum.GTAVC:
						return 8;
					case (int)GameTypeEnum.SA:
						return 9;
				}
				return platform;
			}

			private static int[] levelSizes(Texture image, int levels)
			{
				int[] sizes = new int[levels];
				for(int i = 0; i < levels; i++)
				{
					sizes[i] = image.LockRectangle(typeof(byte), i, LockFlags.None).Length;
					image.UnlockRectangle(i);
				}
				return sizes;
			}

			private string nameAt(byte[] names, int start)
			{
				byte[] name = new byte[32];
				Array.Copy(names, start, name, 0, 32);
				return commonTools.getNullTerminatedString(commonTools.getStringFromBytes(name));
			}

			/// <summary>A name as its 32-byte field: at most 32 characters and NULs after them.</summary>
			private byte[] nameBytes(string name)
			{
				char[] chars = commonTools.getCharArray(commonTools.getNullPaddedString(name, 32));
				byte[] bytes = new byte[32];
				for(int i = 0; i < 32; i++)
				{
					bytes[i] = (byte)chars[i];
				}
				return bytes;
			}

			private static SectionHeader readHeader(BinaryReader br)
			{
				return new SectionHeader(br.ReadInt32(), br.ReadInt32(), br.ReadInt32());
			}

			private void writeHeader(BinaryWriter bw, int sectionType, int sectionSize)
			{
				bw.Write(sectionType);
				bw.Write(sectionSize);
				bw.Write(gameType);
			}
		#endregion

		#region Class Properties
			public TXDTexture[] Textures { get { return textures; } set { textures = value; } }
			public short TextureCount { get { return textureCount; } set { textureCount = value; } }
			public int GameType { get { return gameType; } set { gameType = value; } }
			public string ArchiveFile { get { return archiveFile; } set { archiveFile = value; } }
			public long Offset { get { return offset; } set { offset = value; } }
			public string DebugMessages { get { return debugMessages; } set { debugMessages = value; } }
		#endregion

		#region Class Members
			/// <summary>What a texture's fields do not hold, kept so that saving gives back the bytes read.</summary>
			private class TextureExtras
			{
				public byte[] Padding = new byte[2];
				public byte[] Names;
				public byte[] Extension = new byte[0];
				public byte[][] Indices;
			}

			private TXDTexture[] textures = new TXDTexture[0];
			private short textureCount;
			private int gameType;
			private int loadedGameType;
			private short deviceID;
			private byte[] extension = new byte[0];
			private string archiveFile;
			private long offset;
			private string debugMessages = "";
			private Device device;
			private Dictionary<TXDTexture, TextureExtras> extras = new Dictionary<TXDTexture, TextureExtras>();
			private CommonTools.CommonTools commonTools = new CommonTools.CommonTools();
		#endregion
	}
}
