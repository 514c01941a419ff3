using System;
using System.IO;

namespace GsmLink.Comm
{
	/// <summary>
	/// Makes the comm driver for a profile name such as the COM port chosen in the settings.
	/// </summary>
	public sealed class CommDriverFactory
	{
		/// <summary>
		/// Profiles are read from this file beside the program, when it exists.
		/// </summary>
		public const string CONFIG_FILE = "GsmLink.config";

		private CommDriverFactory() {}

		/// <summary>
		/// Returns a SerialCommDriver configured with the named profile; COM1 to COM4 and
		/// DEFAULT work without a config file.
		/// </summary>
		/// <param name="name">Profile name</param>
		public static ICommDriver GetCommDriver(string name)
		{
			string configFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, CONFIG_FILE);
			return new SerialCommDriver(configFile, name);
		}
	}
}
