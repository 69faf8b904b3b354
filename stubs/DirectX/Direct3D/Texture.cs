// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
using System;

namespace Microsoft.DirectX.Direct3D
{
	/// <summary>
	/// A texture with its mip levels. Each level is kept as the bytes of the texture's own Format:
	/// raw 4x4 blocks for Dxt1/Dxt3, 4 bytes a pixel for A8R8G8B8/X8R8G8B8, 2 for the 16-bit formats,
	/// rows from the top with no padding. Level i is (width >> i) x (height >> i), at least 1 x 1.
	/// </summary>
	public class Texture : IDisposable
	{
		private readonly int width;
		private readonly int height;
		private readonly Format format;
		private byte[][] levels;
		private Array[] locked;

		/// <summary>
		/// numLevels 0 makes the whole chain down to 1 x 1; more levels than that chain has, or a
		/// size below 1, is an InvalidCallException.
		/// </summary>
		public Texture(Device device, int width, int height, int numLevels, Usage usage, Format format, Pool pool)
		{
			int chain = 1;
			while((width >> chain) > 0 || (height >> chain) > 0)
			{
				chain++;
			}
			if(width < 1 || height < 1 || numLevels < 0 || numLevels > chain)
			{
				throw new InvalidCallException();
			}
			this.width = width;
			this.height = height;
			this.format = format;
			levels = new byte[numLevels == 0 ? chain : numLevels][];
			locked = new Array[levels.Length];
			for(int i = 0; i < levels.Length; i++)
			{
				levels[i] = new byte[PixelData.LevelSize(format, LevelWidth(i), LevelHeight(i))];
			}
		}

		public Surface GetSurfaceLevel(int level)
		{
			CheckLevel(level);
			return new Surface(this, level);
		}

		/// <summary>
		/// Hands out a copy of the level's bytes as an array of typeLock (a primitive type) shaped by
		/// ranks, filled in memory order (so ranks {w, h} on a square level index as [y, x]); with no
		/// ranks, a one-dimensional array of the whole level. UnlockRectangle writes it back.
		/// </summary>
		public Array LockRectangle(Type typeLock, int level, LockFlags flags, params int[] ranks)
		{
			CheckLevel(level);
			Array data = ranks.Length == 0
				? Array.CreateInstance(typeLock, levels[level].Length / Buffer.ByteLength(Array.CreateInstance(typeLock, 1)))
				: Array.CreateInstance(typeLock, ranks);
			Buffer.BlockCopy(levels[level], 0, data, 0, Math.Min(levels[level].Length, Buffer.ByteLength(data)));
			locked[level] = data;
			return data;
		}

		public void UnlockRectangle(int level)
		{
			CheckLevel(level);
			if(locked[level] == null)
			{
				throw new InvalidCallException();
			}
			Buffer.BlockCopy(locked[level], 0, levels[level], 0, Math.Min(levels[level].Length, Buffer.ByteLength(locked[level])));
			locked[level] = null;
		}

		/// <summary>Rebuilds every level below the first from the first.</summary>
		public void GenerateMipSubLevels()
		{
			FilterLevels(0);
		}

		public void Dispose()
		{
			levels = null;
			locked = null;
		}

		public int LevelCount { get { return levels.Length; } }

		public SurfaceDescription GetLevelDescription(int level)
		{
			CheckLevel(level);
			SurfaceDescription description = new SurfaceDescription();
			description.Format = format;
			description.Width = LevelWidth(level);
			description.Height = LevelHeight(level);
			return description;
		}

		internal Format Format { get { return format; } }
		internal int LevelWidth(int level) { return Math.Max(1, width >> level); }
		internal int LevelHeight(int level) { return Math.Max(1, height >> level); }
		internal byte[] LevelBytes(int level) { return levels[level]; }

		internal int[] GetPixels(int level)
		{
			CheckLevel(level);
			return PixelData.Decode(format, levels[level], LevelWidth(level), LevelHeight(level));
		}

		internal void SetPixels(int level, int[] pixels)
		{
			CheckLevel(level);
			levels[level] = PixelData.Encode(format, pixels, LevelWidth(level), LevelHeight(level));
		}

		/// <summary>Each level below srcLevel is made by halving the one above it (2x2 averages).</summary>
		internal void FilterLevels(int srcLevel)
		{
			int[] pixels = GetPixels(srcLevel);
			for(int i = srcLevel + 1; i < levels.Length; i++)
			{
				pixels = PixelData.Scale(pixels, LevelWidth(i - 1), LevelHeight(i - 1), LevelWidth(i), LevelHeight(i), Filter.Linear);
				SetPixels(i, pixels);
			}
		}

		private void CheckLevel(int level)
		{
			if(level < 0 || level >= levels.Length)
			{
				throw new InvalidCallException();
			}
		}
	}
}
