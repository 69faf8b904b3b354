// Stand-in for Managed DirectX (not the real library): only what this project calls, written for it.
namespace Microsoft.DirectX.Direct3D
{
	/// <summary>Loads textures from image files, saves them, and builds mip levels.</summary>
	public static class TextureLoader
	{
		/// <summary>
		/// Loads a BMP, JPG, PNG, TGA or DDS file at its own size with the whole mip chain, in
		/// A8R8G8B8 (Dxt1/Dxt3 for a DDS file of that kind).
		/// </summary>
		public static Texture FromFile(Device device, string srcFile)
		{
			int width, height;
			Format format;
			int[] pixels = ImageFile.Read(srcFile, out width, out height, out format);
			Texture texture = new Texture(device, width, height, 0, Usage.None, format, Pool.Managed);
			texture.SetPixels(0, pixels);
			texture.FilterLevels(0);
			return texture;
		}

		/// <summary>
		/// Loads an image file into a texture of the given format, scaled with filter to width x height
		/// (0 or less: the file's own size), with mipLevels levels (0: the whole chain) made from the
		/// first. Pixels equal to a non-zero colorKey become transparent black.
		/// </summary>
		public static Texture FromFile(Device device, string srcFile, int width, int height, int mipLevels, Usage usage, Format format, Pool pool, Filter filter, Filter mipFilter, int colorKey)
		{
			int fileWidth, fileHeight;
			Format fileFormat;
			int[] pixels = ImageFile.Read(srcFile, out fileWidth, out fileHeight, out fileFormat);
			PixelData.ApplyColorKey(pixels, colorKey);
			width = width > 0 ? width : fileWidth;
			height = height > 0 ? height : fileHeight;
			Texture texture = new Texture(device, width, height, mipLevels, usage, format, pool);
			texture.SetPixels(0, PixelData.Scale(pixels, fileWidth, fileHeight, width, height, filter));
			texture.FilterLevels(0);
			return texture;
		}

		/// <summary>
		/// Writes the first level to a file: BMP and JPG without alpha, PNG and TGA (32-bit) with it;
		/// DDS keeps every level in the texture's own format.
		/// </summary>
		public static void Save(string destFile, ImageFileFormat destFormat, Texture srcTexture)
		{
			ImageFile.Write(destFile, destFormat, srcTexture);
		}

		/// <summary>Rebuilds the levels below srcLevel from it, each the 2x2 average of the one above.</summary>
		public static void FilterTexture(Texture texture, int srcLevel, Filter filter)
		{
			texture.FilterLevels(srcLevel);
		}

		public static ImageInformation ImageInformationFromFile(string srcFile)
		{
			int width, height;
			Format format;
			ImageFile.Read(srcFile, out width, out height, out format);
			ImageInformation information = new ImageInformation();
			information.Width = width;
			information.Height = height;
			return information;
		}
	}
}
