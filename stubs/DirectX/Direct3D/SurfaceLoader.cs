// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
using System;

namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Copies pixels between texture levels.</summary>
	public static class SurfaceLoader
	{
		/// <summary>
		/// Converts the source level into the destination level's format and size: Filter.None copies
		/// without scaling (outside the source is transparent black), other filters scale. Source
		/// pixels equal to a non-zero colorKey (0xAARRGGBB) become transparent black. A level of the
		/// same format and size with no colour key is copied byte for byte, and so is one between the
		/// two 32-bit formats, which lay their pixels out alike (X8R8G8B8 keeps the byte it is given).
		/// </summary>
		public static void FromSurface(Surface destSurface, Surface srcSurface, Filter filter, int colorKey)
		{
			Texture src = srcSurface.Texture;
			Texture dest = destSurface.Texture;
			if(colorKey == 0 && (src.Format == dest.Format || PixelData.BytesPerPixel(src.Format) == 4 && PixelData.BytesPerPixel(dest.Format) == 4) && src.LevelWidth(srcSurface.Level) == dest.LevelWidth(destSurface.Level)
				&& src.LevelHeight(srcSurface.Level) == dest.LevelHeight(destSurface.Level))
			{
				Buffer.BlockCopy(src.LevelBytes(srcSurface.Level), 0, dest.LevelBytes(destSurface.Level), 0, src.LevelBytes(srcSurface.Level).Length);
				return;
			}
			int[] pixels = src.GetPixels(srcSurface.Level);
			PixelData.ApplyColorKey(pixels, colorKey);
			dest.SetPixels(destSurface.Level, PixelData.Scale(pixels, src.LevelWidth(srcSurface.Level), src.LevelHeight(srcSurface.Level),
				dest.LevelWidth(destSurface.Level), dest.LevelHeight(destSurface.Level), filter));
		}
	}
}
