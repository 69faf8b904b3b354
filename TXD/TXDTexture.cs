/*
 * Holds one texture's format metadata, names, optional palette and mip-level sizes alongside the
 * Direct3D texture that carries its pixels. The copy constructor rebuilds that texture on a
 * caller-chosen device, the name setters keep lowercase copies in step, and Dispose releases the
 * Direct3D texture.
 */
using System;
using Microsoft.DirectX;
using Microsoft.DirectX.Direct3D;

namespace TXD
{
	public class TXDTexture : IDisposable
	{
		#region Class Methods
			public TXDTexture()
			{}

			/// <summary>
			/// Copies the metadata from nt, then allocates a new managed-pool texture with the same
			/// size, level count and format on device; nt.TextureImage must already hold at least
			/// mipMaps levels.
			/// </summary>
			public TXDTexture(TXDTexture nt, Device device)
			{
				platformID = nt.platformID;
				rasterFormat = nt.rasterFormat;
				alphaUsed = nt.alphaUsed;
				dataSize3 = nt.dataSize3;
				filterFlags = nt.filterFlags;
				textureName = nt.textureName;
				alphaName = nt.alphaName;
				lowerTextureName = nt.lowerTextureName;
				lowerAlphaName = nt.lowerAlphaName;
				bytesPerPixel = nt.bytesPerPixel;
				mipMaps = nt.mipMaps;
				alwaysFour = nt.alwaysFour;
				dxtcNum = nt.dxtcNum;
				wrapU = nt.wrapU;
				wrapV = nt.wrapV;
				usingAlpha = nt.usingAlpha;
				// Palette and mipMapSizes are assigned by reference, so the copy and nt share
				// those arrays and a change to an entry shows in both.
				if(nt.palette != null)
				{
					palette = nt.palette;
				}
				width = nt.width;
				height = nt.height;
				mipMapSizes = nt.mipMapSizes;
				format = nt.format;

				texture = new Texture(device, width, height, mipMaps, 0, format, Pool.Managed);
				for(int i=0; i < mipMaps; i++)
				{
					// Level i of the source goes into level i of the new texture; the two have
					// equal dimensions at every level, so no filtering is needed.
					SurfaceLoader.FromSurface(texture.GetSurfaceLevel(i), nt.texture.GetSurfaceLevel(i), Filter.None, 0);
				}
			}

			/// <summary>
			/// TextureImage must be set first, as the parameterless constructor leaves it null.
			/// </summary>
			public void Dispose()
			{
				texture.Dispose();
			}
		#endregion

		#region Class Properties
			public PaletteEntry[] Palette { get { return palette; } set { palette = value; } }
			public int PlatformID { get { return platformID; } set { platformID = value; } }
			public int DataSize3 { get { return dataSize3; } set { dataSize3 = value; } }
			public short FilterFlags { get { return filterFlags; } set { filterFlags = value; } }
			public byte TextureWrapU { get { return wrapU; } set { wrapU = value; } }
			public byte TextureWrapV { get { return wrapV; } set { wrapV = value; } }
			public int RasterFormat { get { return rasterFormat; } set { rasterFormat = value; } }
			public int AlphaUsed { get { return alphaUsed; } set { alphaUsed = value; } }
			public byte BytesPerPixel { get { return bytesPerPixel; } set { bytesPerPixel = value; } }
			public byte MipMaps { get { return mipMaps; } set { mipMaps = value; } }
			public byte AlwaysFour { get { return alwaysFour; } set { alwaysFour = value; } }
			public byte DXTCNumber { get { return dxtcNum; } set { dxtcNum = value; } }
			public short Width { get { return width; } set { width = value; } }
			public short Height { get { return height; } set { height = value; } }
			/// <summary>
			/// Setting either name also recomputes its lowercase copy, so the value must not be
			/// null; assigning LowerTextureName or LowerAlphaName directly can leave a pair out of
			/// step.
			/// </summary>
			public string TextureName { get { return textureName; } set { textureName = value; lowerTextureName = textureName.ToLower(); } }
			public string AlphaName { get { return alphaName; } set { alphaName = value; lowerAlphaName = alphaName.ToLower(); } }
			/// <summary>
			/// Replacing the texture here does not dispose the previous one.
			/// </summary>
			public Texture TextureImage { get { return texture; } set { texture = value; } }
			public int [] MipMapSizes { get { return mipMapSizes; } set { mipMapSizes = value; } }
			public bool UsingAlpha { get { return usingAlpha; } set { usingAlpha = value; } }
			public string LowerTextureName { get { return lowerTextureName; } set { lowerTextureName = value; } }
			public string LowerAlphaName { get { return lowerAlphaName; } set { lowerAlphaName = value; } }
			public Format TextureFormat { get { return format; } set { format = value; } }
		#endregion

		#region Class Members
			private int platformID;
			private int rasterFormat;
			private int alphaUsed;
			private int dataSize3;
			private short filterFlags;
			private string textureName;
			private string alphaName;
			private string lowerTextureName;
			private string lowerAlphaName;
			private byte bytesPerPixel;
			private byte mipMaps;
			private byte alwaysFour;
			private byte dxtcNum;
			private byte wrapU;
			private byte wrapV;
			private bool usingAlpha;
			private PaletteEntry [] palette;
			private short width;
			private short height;
			private int [] mipMapSizes;
			private Texture texture;
			private Format format;
		#endregion
	}
}
