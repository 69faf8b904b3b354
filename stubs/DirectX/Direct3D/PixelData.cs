// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
using System;
using BCnEncoder.Decoder;
using BCnEncoder.Encoder;
using BCnEncoder.Shared;

namespace Microsoft.DirectX.Direct3D
{
	/// <summary>
	/// Converts one level's bytes between its Format and 32-bit ARGB pixels (0xAARRGGBB, rows from the
	/// top), and scales pixels. DXT blocks are encoded and decoded by the BCnEncoder package.
	/// </summary>
	internal static class PixelData
	{
		internal static bool IsDxt(Format format)
		{
			return format == Format.Dxt1 || format == Format.Dxt3;
		}

		/// <summary>Bytes of one level: whole 4x4 blocks for DXT, else width * height pixels.</summary>
		internal static int LevelSize(Format format, int width, int height)
		{
			if(IsDxt(format))
			{
				return ((width + 3) / 4) * ((height + 3) / 4) * (format == Format.Dxt1 ? 8 : 16);
			}
			return width * height * BytesPerPixel(format);
		}

		internal static int BytesPerPixel(Format format)
		{
			return (format == Format.A8R8G8B8 || format == Format.X8R8G8B8) ? 4 : 2;
		}

		internal static int[] Decode(Format format, byte[] data, int width, int height)
		{
			int[] pixels = new int[width * height];
			if(IsDxt(format))
			{
				int paddedWidth = (width + 3) & ~3;
				ColorRgba32[] decoded = new BcDecoder().DecodeRaw(data, paddedWidth, (height + 3) & ~3, format == Format.Dxt1 ? CompressionFormat.Bc1WithAlpha : CompressionFormat.Bc2);
				for(int y = 0; y < height; y++)
				{
					for(int x = 0; x < width; x++)
					{
						ColorRgba32 c = decoded[y * paddedWidth + x];
						pixels[y * width + x] = (c.a << 24) | (c.r << 16) | (c.g << 8) | c.b;
					}
				}
				return pixels;
			}
			if(BytesPerPixel(format) == 4)
			{
				Buffer.BlockCopy(data, 0, pixels, 0, pixels.Length * 4);
				if(format == Format.X8R8G8B8)
				{
					for(int i = 0; i < pixels.Length; i++)
					{
						pixels[i] |= unchecked((int)0xFF000000);
					}
				}
				return pixels;
			}
			for(int i = 0; i < pixels.Length; i++)
			{
				int v = data[i * 2] | (data[i * 2 + 1] << 8);
				switch(format)
				{
					case Format.R5G6B5:
						pixels[i] = Argb(255, Expand(v >> 11, 5), Expand(v >> 5, 6), Expand(v, 5));
						break;
					case Format.A1R5G5B5:
						pixels[i] = Argb((v & 0x8000) != 0 ? 255 : 0, Expand(v >> 10, 5), Expand(v >> 5, 5), Expand(v, 5));
						break;
					default:
						pixels[i] = Argb(Expand(v >> 12, 4), Expand(v >> 8, 4), Expand(v >> 4, 4), Expand(v, 4));
						break;
				}
			}
			return pixels;
		}

		internal static byte[] Encode(Format format, int[] pixels, int width, int height)
		{
			if(IsDxt(format))
			{
				int paddedWidth = (width + 3) & ~3;
				int paddedHeight = (height + 3) & ~3;
				bool transparent = false;
				// Edge pixels are repeated into the padding of blocks that stick out of the level.
				int[] padded = new int[paddedWidth * paddedHeight];
				for(int y = 0; y < paddedHeight; y++)
				{
					for(int x = 0; x < paddedWidth; x++)
					{
						padded[y * paddedWidth + x] = pixels[Math.Min(y, height - 1) * width + Math.Min(x, width - 1)];
						transparent |= (uint)padded[y * paddedWidth + x] < 0x80000000;
					}
				}
				byte[] bgra = new byte[padded.Length * 4];
				Buffer.BlockCopy(padded, 0, bgra, 0, bgra.Length);
				// Dxt1 keeps 1-bit alpha only when some pixel is more than half transparent.
				BcEncoder encoder = new BcEncoder(format == Format.Dxt3 ? CompressionFormat.Bc2 : (transparent ? CompressionFormat.Bc1WithAlpha : CompressionFormat.Bc1));
				encoder.OutputOptions.GenerateMipMaps = false;
				encoder.OutputOptions.Quality = CompressionQuality.Fast;
				return encoder.EncodeToRawBytes(bgra, paddedWidth, paddedHeight, PixelFormat.Bgra32)[0];
			}
			byte[] data = new byte[LevelSize(format, width, height)];
			if(BytesPerPixel(format) == 4)
			{
				Buffer.BlockCopy(pixels, 0, data, 0, data.Length);
				if(format == Format.X8R8G8B8)
				{
					for(int i = 3; i < data.Length; i += 4)
					{
						data[i] = 0xFF;
					}
				}
				return data;
			}
			for(int i = 0; i < pixels.Length; i++)
			{
				int a = (pixels[i] >> 24) & 0xFF, r = (pixels[i] >> 16) & 0xFF, g = (pixels[i] >> 8) & 0xFF, b = pixels[i] & 0xFF;
				int v;
				switch(format)
				{
					case Format.R5G6B5:
						v = (Reduce(r, 5) << 11) | (Reduce(g, 6) << 5) | Reduce(b, 5);
						break;
					case Format.A1R5G5B5:
						v = (a >= 128 ? 0x8000 : 0) | (Reduce(r, 5) << 10) | (Reduce(g, 5) << 5) | Reduce(b, 5);
						break;
					default:
						v = (Reduce(a, 4) << 12) | (Reduce(r, 4) << 8) | (Reduce(g, 4) << 4) | Reduce(b, 4);
						break;
				}
				data[i * 2] = (byte)v;
				data[i * 2 + 1] = (byte)(v >> 8);
			}
			return data;
		}

		/// <summary>
		/// Scales pixels to another size. Filter.None does not scale: the source is copied to the same
		/// place and everything outside it is transparent black. Other filters sample bilinearly, so
		/// halving averages each 2x2 square.
		/// </summary>
		internal static int[] Scale(int[] src, int srcWidth, int srcHeight, int destWidth, int destHeight, Filter filter)
		{
			int[] dest = new int[destWidth * destHeight];
			if(filter == Filter.None || (srcWidth == destWidth && srcHeight == destHeight))
			{
				for(int y = 0; y < Math.Min(srcHeight, destHeight); y++)
				{
					Array.Copy(src, y * srcWidth, dest, y * destWidth, Math.Min(srcWidth, destWidth));
				}
				return dest;
			}
			for(int y = 0; y < destHeight; y++)
			{
				double sy = Math.Max(0, Math.Min(srcHeight - 1, (y + 0.5) * srcHeight / destHeight - 0.5));
				int y0 = (int)sy, y1 = Math.Min(y0 + 1, srcHeight - 1);
				double fy = sy - y0;
				for(int x = 0; x < destWidth; x++)
				{
					double sx = Math.Max(0, Math.Min(srcWidth - 1, (x + 0.5) * srcWidth / destWidth - 0.5));
					int x0 = (int)sx, x1 = Math.Min(x0 + 1, srcWidth - 1);
					double fx = sx - x0;
					int result = 0;
					for(int shift = 0; shift < 32; shift += 8)
					{
						double top = Channel(src[y0 * srcWidth + x0], shift) * (1 - fx) + Channel(src[y0 * srcWidth + x1], shift) * fx;
						double bottom = Channel(src[y1 * srcWidth + x0], shift) * (1 - fx) + Channel(src[y1 * srcWidth + x1], shift) * fx;
						result |= (int)(top * (1 - fy) + bottom * fy + 0.5) << shift;
					}
					dest[y * destWidth + x] = result;
				}
			}
			return dest;
		}

		/// <summary>Pixels equal to a non-zero colour key become transparent black.</summary>
		internal static void ApplyColorKey(int[] pixels, int colorKey)
		{
			for(int i = 0; colorKey != 0 && i < pixels.Length; i++)
			{
				if(pixels[i] == colorKey)
				{
					pixels[i] = 0;
				}
			}
		}

		private static int Channel(int pixel, int shift)
		{
			return (pixel >> shift) & 0xFF;
		}

		private static int Argb(int a, int r, int g, int b)
		{
			return (a << 24) | (r << 16) | (g << 8) | b;
		}

		/// <summary>Widens the low bits of value to 8 bits by repeating its top bits.</summary>
		private static int Expand(int value, int bits)
		{
			value &= (1 << bits) - 1;
			return (value << (8 - bits)) | (value >> (2 * bits - 8));
		}

		private static int Reduce(int value, int bits)
		{
			return (value * ((1 << bits) - 1) + 127) / 255;
		}
	}
}
