using Microsoft.Win32;

namespace CommonTools
{
	/// <summary>
	/// Registers a file type for the current user: an extension names the type, and the type names
	/// its description, icon and the program that opens it. (Mono keeps its own registry.)
	/// </summary>
	public class FileExtension
	{
		private string name;
		private string description;
		private string exePath;

		public FileExtension(string name, string description, string exePath)
		{
			this.name = name;
			this.description = description;
			this.exePath = exePath;
		}

		/// <summary>Ties extension (e.g. ".txd") to this type, opened by the program with the file as its argument.</summary>
		public void SetExtension(string extension)
		{
			using(RegistryKey classes = Registry.CurrentUser.CreateSubKey(@"Software\Classes"))
			{
				using(RegistryKey key = classes.CreateSubKey(extension))
				{
					key.SetValue("", name);
				}
				using(RegistryKey key = classes.CreateSubKey(name))
				{
					key.SetValue("", description);
				}
				using(RegistryKey key = classes.CreateSubKey(name + @"\DefaultIcon"))
				{
					key.SetValue("", exePath + ",0");
				}
				using(RegistryKey key = classes.CreateSubKey(name + @"\shell\open\command"))
				{
					key.SetValue("", "\"" + exePath + "\" \"%1\"");
				}
			}
		}
	}
}
