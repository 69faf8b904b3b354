using System;
using System.Drawing;
using System.IO;

namespace CommonTools
{
	/// <summary>
	/// String, path and colour helpers shared by the parts: fixed-size names of archive entries,
	/// parts of file paths, and colour inversion.
	/// </summary>
	public class CommonTools
	{
		/// <summary>One character a byte, so a fixed-size name field reads back unchanged.</summary>
		public string getStringFromBytes(byte[] bytes)
		{
			char[] chars = new char[bytes.Length];
			for(int i = 0; i < bytes.Length; i++)
			{
				chars[i] = (char)bytes[i];
			}
			return new string(chars);
		}

		/// <summary>The text before the first NUL, e.g. "wall\0\0\0" gives "wall".</summary>
		public string getNullTerminatedString(string text)
		{
			int end = text.IndexOf('\0');
			return end < 0 ? text : text.Substring(0, end);
		}

		/// <summary>The text cut or padded with NULs to exactly length characters.</summary>
		public string getNullPaddedString(string text, int length)
		{
			return text.Length > length ? text.Substring(0, length) : text.PadRight(length, '\0');
		}

		public char[] getCharArray(string text)
		{
			return text.ToCharArray();
		}

		/// <summary>
		/// The text after the last separator (all of it when there is none). The callers pass '\\'
		/// for file paths, so a '/' counts as well there, as paths use it on Mono.
		/// </summary>
		public string getLastSection(string text, char separator)
		{
			int last = text.LastIndexOf(separator);
			if(separator == '\\')
			{
				last = Math.Max(last, text.LastIndexOf('/'));
			}
			return text.Substring(last + 1);
		}

		/// <summary>The file's name without its folder and extension, e.g. "C:\a\gta3.txd" gives "gta3".</summary>
		public string getFileNameFromPath(string path)
		{
			string name = getLastSection(path, '\\');
			int dot = name.LastIndexOf('.');
			return dot < 0 ? name : name.Substring(0, dot);
		}

		/// <summary>The folder part of a path without the last separator, e.g. "C:\a\b.txd" gives "C:\a".</summary>
		public string getDirectoryFromPath(string path)
		{
			return path.Substring(0, Math.Max(0, path.Length - getLastSection(path, '\\').Length - 1));
		}

		public bool doesFileExsist(string path)
		{
			return File.Exists(path);
		}

		/// <summary>The negative of the colour; alpha is kept.</summary>
		public Color InvertColor(Color color)
		{
			return Color.FromArgb(color.A, 255 - color.R, 255 - color.G, 255 - color.B);
		}

		/// <summary>The alpha inverted; the colour is kept.</summary>
		public Color InvertAlphaColor(Color color)
		{
			return Color.FromArgb(255 - color.A, color.R, color.G, color.B);
		}
	}
}
