using System;
using System.Diagnostics;
using System.IO;
using System.Threading;

namespace GsmLink.Tests
{
	/// <summary>
	/// Test helper: the GSM modem stand-in (stubs/gsm-modem) on a pseudo-terminal, reached as COM1.
	/// </summary>
	public class ModemFixture : IDisposable
	{
		public readonly string Folder = Path.Combine(Path.GetTempPath(), "gsm-test-" + Guid.NewGuid().ToString("N"));
		private Process modem;

		public string Link { get { return Path.Combine(Folder, "modem"); } }
		public string Sent { get { return Path.Combine(Folder, "sent.txt"); } }
		public string Inbox { get { return Path.Combine(Folder, "inbox"); } }

		public void Start(string options = "")
		{
			Directory.CreateDirectory(Folder);
			string script = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/gsm-modem/gsm_modem.py"));
			modem = Process.Start(new ProcessStartInfo("/usr/bin/python3",
				script + " --link " + Link + " --sent " + Sent + " --inbox " + Inbox + " " + options) { UseShellExecute = false });
			for (int i = 0; i < 50 && !File.Exists(Link); i++) Thread.Sleep(100);
			Environment.SetEnvironmentVariable("GSMLINK_COM1", Link);
		}

		public void Dispose()
		{
			if (modem != null && !modem.HasExited) modem.Kill();
			if (Directory.Exists(Folder)) Directory.Delete(Folder, true);
		}

		public static bool Eventually(Func<bool> condition)
		{
			DateTime until = DateTime.Now.AddSeconds(20);
			while (!condition() && DateTime.Now < until) Thread.Sleep(100);
			return condition();
		}
	}
}
