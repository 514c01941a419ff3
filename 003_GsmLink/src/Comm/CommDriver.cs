using System;
using System.Collections.Specialized;
using System.IO;
using System.Xml;

namespace GsmLink.Comm
{
	/// <summary>
	/// Base of the comm drivers: state flags and the settings of a profile read from a config
	/// file of the form
	/// &lt;configuration&gt;&lt;profile name="..."&gt;&lt;setting name="portName" value="COM1"/&gt;...&lt;/profile&gt;&lt;/configuration&gt;.
	/// </summary>
	public abstract class CommDriver : ICommDriver
	{
		/// <summary>
		/// Whether the driver is started.
		/// </summary>
		protected bool isStarted = false;

		/// <summary>
		/// Whether the driver has been configured.
		/// </summary>
		protected bool isConfigured = false;

		private NameValueCollection settings = new NameValueCollection();

		/// <summary>
		/// Settings of the loaded profile; empty when none was found.
		/// </summary>
		protected NameValueCollection Settings
		{
			get { return this.settings; }
		}

		/// <summary>
		/// Whether the driver is started.
		/// </summary>
		public bool IsStarted
		{
			get { return this.isStarted; }
		}

		/// <summary>
		/// Loads the settings of the named profile from the config file. An unknown file or
		/// profile leaves the settings empty.
		/// </summary>
		/// <param name="configFile">Config file</param>
		/// <param name="profileName">Profile name</param>
		public virtual void Configure(string configFile, string profileName)
		{
			this.settings = new NameValueCollection();
			if (configFile == null || profileName == null || !File.Exists(configFile)) return;

			XmlDocument doc = new XmlDocument();
			doc.Load(configFile);
			foreach (XmlElement profile in doc.GetElementsByTagName("profile"))
			{
				if (String.Compare(profile.GetAttribute("name"), profileName, true) != 0) continue;
				foreach (XmlElement setting in profile.GetElementsByTagName("setting"))
					this.settings[setting.GetAttribute("name")] = setting.GetAttribute("value");
				break;
			}
		}

		public abstract void Start();

		public abstract void Stop();

		public abstract bool SendCommand(string command);

		public abstract string GetResponse(string[] endTokens, TimeSpan timeout);

		public abstract string Transact(string command, string[] endTokens, TimeSpan timeout);

		public abstract string Transact(string[] commands, string[][] endTokens,
			string[] successTokens, out string[] responses, TimeSpan pauseTime, TimeSpan timeout);
	}
}
