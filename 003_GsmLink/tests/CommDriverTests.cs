using System;
using System.IO;
using GsmLink.Comm;
using Xunit;

namespace GsmLink.Tests
{
	public class CommDriverTests : IDisposable
	{
		private readonly string configFile = Path.GetTempFileName();

		public CommDriverTests()
		{
			File.WriteAllText(configFile,
				"<configuration>" +
				"<profile name='Other'><setting name='portName' value='COM9'/></profile>" +
				"<profile name='Modem'><setting name='portName' value='COM3'/><setting name='baudRate' value='9600'/>" +
				"<setting name='parity' value='Even'/></profile>" +
				"<profile name='Broken'><setting name='portName' value='COM3'/><setting name='parity' value='Sometimes'/></profile>" +
				"</configuration>");
		}

		public void Dispose()
		{
			File.Delete(configFile);
		}

		private class ProfileReader : CommDriver
		{
			public string this[string name] { get { return Settings[name]; } }
			public int Count { get { return Settings.Count; } }
			public override void Start() {}
			public override void Stop() {}
			public override bool SendCommand(string command) { return false; }
			public override string GetResponse(string[] endTokens, TimeSpan timeout) { return ""; }
			public override string Transact(string command, string[] endTokens, TimeSpan timeout) { return ""; }
			public override string Transact(string[] commands, string[][] endTokens, string[] successTokens,
				out string[] responses, TimeSpan pauseTime, TimeSpan timeout) { responses = null; return ""; }
		}

		[Fact]
		public void ProfileSettingsAreLoadedFromTheConfigFile()
		{
			ProfileReader reader = new ProfileReader();

			reader.Configure(configFile, "MODEM");
			Assert.Equal("COM3", reader["portName"]);
			Assert.Equal("9600", reader["baudRate"]);
			Assert.Null(reader["stopBits"]);

			reader.Configure(configFile, "Missing");
			Assert.Equal(0, reader.Count);
			reader.Configure(configFile + ".none", "Modem");
			Assert.Equal(0, reader.Count);
		}

		[Fact]
		public void SerialDriverRejectsABadSettingAndUnknownProfile()
		{
			ApplicationException bad = Assert.Throws<ApplicationException>(() => new SerialCommDriver(configFile, "Broken"));
			Assert.Contains("'Sometimes' is not a valid Parity value.", bad.Message);

			Assert.Throws<ApplicationException>(() => new SerialCommDriver(configFile, "Nowhere"));
			Assert.False(CommDriverFactory.GetCommDriver("COM2").IsStarted);
		}
	}
}
