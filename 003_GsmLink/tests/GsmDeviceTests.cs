using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using GsmLink.Comm;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace GsmLink.Tests
{
	/// <summary>
	/// GsmDevice over the serial port and the modem stand-in.
	/// </summary>
	public class GsmDeviceTests : ModemFixture
	{
		private const string Deliver = "07917283010010F5040BC87238880900F10000993092516195800AE8329BFD4697D9EC37";

		private GsmDevice Started(SyncOptions options)
		{
			GsmDevice device = new GsmDevice("test", CommDriverFactory.GetCommDriver("COM1"));
			device.SyncOptions = options;
			return device;
		}

		// Stop aborts the device's threads, which end once their serial read returns; the test host
		// must not unload while they do.
		private static void WaitForThreads()
		{
			System.Threading.Thread.Sleep(1500);
		}

		[Fact]
		public void StartConnectsAndReadsTheDeviceAndStopDisconnects()
		{
			Start();
			GsmDevice device = Started(SyncOptions.AutoNotify);
			List<string> events = new List<string>();
			device.Connected += (s, e) => events.Add("connected");
			device.Disconnected += (s, e) => events.Add("disconnected");

			device.Start();
			Assert.True(device.IsConnected);
			Assert.True(device.SupportsPduMode);
			Assert.Equal("GsmLink", device.Manufacturer);
			Assert.Equal("Modemstand-in", device.Model);
			Assert.Equal("350000000000001", device.SerialNumber);
			Assert.True(device.IsUsingBattery);
			Assert.Equal(85, device.BatteryLevel);
			Assert.Equal(65, device.SignalQuality);
			device.Stop();

			Assert.Equal(new[] { "connected", "disconnected" }, events);

			// Another modem on the port: Swapped tells the new device's information, and a storage
			// chosen while stopped is the one applied on connect.
			using (ModemFixture other = new ModemFixture())
			{
				other.Start("--manufacturer Other");
				SwappedEventArgs swapped = null;
				device.Swapped += (s, e) => swapped = e;
				device.MessageStorage = MessageStorage.Sim;
				device.Start();
				device.Stop();
				Assert.Equal("Other", swapped.Manufacturer);
				Assert.Equal(MessageStorage.Sim, device.MessageStorage);
			}
		}

		[Fact]
		public void APortWithNothingOnItGivesNoConnection()
		{
			Directory.CreateDirectory(Folder);
			Process silent = Process.Start(new ProcessStartInfo("/usr/bin/python3",
				"-c \"import os,time; m,s=os.openpty(); os.symlink(os.ttyname(s), '" + Link + "'); time.sleep(60)\"") { UseShellExecute = false });
			try
			{
				Assert.True(Eventually(() => File.Exists(Link)));
				Environment.SetEnvironmentVariable("GSMLINK_COM1", Link);
				GsmDevice device = Started(SyncOptions.None);
				device.Start();
				Assert.False(device.IsConnected);
				Assert.Throws<ApplicationException>(() => device.GetMessages(MessageStatus.All, false));
				device.Stop();
			}
			finally
			{
				silent.Kill();
			}
		}

		[Fact]
		public void TextAndBinaryMessagesAreSentAtOnceAndQueued()
		{
			Start();
			GsmDevice device = Started(SyncOptions.AutoNotify);
			device.Start();
			Assert.True(device.SendMessage("+46708251358", "hellohello", false));
			Assert.True(device.SendMessage("0123456", new byte[] { 1, 2, 255 }, false));
			device.Stop();
			Assert.Equal(new[] { "0011000B916407281553F80000AA0AE8329BFD4697D9EC37", "0011000781103254F60004AA030102FF" }, File.ReadAllLines(Sent));

			GsmDevice queued = Started(SyncOptions.AutoNotify | SyncOptions.AutoSendReceive);
			List<SmsMessage> succeeded = new List<SmsMessage>();
			queued.SendMessageSucceeded += (s, e) => { lock (succeeded) succeeded.Add(e.Message); };
			queued.Start();
			Assert.True(queued.SendMessage("+4912345", "Disk C: Error"));
			Assert.True(Eventually(() => { lock (succeeded) return succeeded.Count == 1; }));
			queued.Stop();
			WaitForThreads();
			SmsMessage received = new SmsMessage(File.ReadAllLines(Sent)[2]);
			Assert.Equal("+4912345", received.PhoneNumber);
			Assert.Equal("Disk C: Error", received.Text);
			Assert.Equal(MessageStatus.Sent, succeeded[0].Status);
		}

		[Fact]
		public void ARefusedMessageIsRetriedAndThenReportedFailed()
		{
			Start("--fail-send");
			GsmDevice device = Started(SyncOptions.AutoNotify);
			device.SendMessageRetryCount = 1;
			List<SendMessageResultEventArgs> failed = new List<SendMessageResultEventArgs>();
			device.SendMessageFailed += (s, e) => { lock (failed) failed.Add(e); };
			device.Start();

			Assert.False(device.SendMessage("+4912345", "Disk C: Error", false));
			Assert.True(Eventually(() => { lock (failed) return failed.Count == 1; }));
			device.Stop();
			Assert.Equal(1, failed[0].RetryCount);
			Assert.False(File.Exists(Sent));
		}

		[Fact]
		public void MessagesAreListedReadDeletedAndReceivedInTheBackground()
		{
			Start();
			Directory.CreateDirectory(Inbox);
			File.WriteAllText(Path.Combine(Inbox, "1.pdu"), Deliver);
			File.WriteAllText(Path.Combine(Inbox, "2.pdu"), Deliver);
			GsmDevice device = Started(SyncOptions.None);
			device.Start();

			SmsMessage[] messages = device.GetMessages(MessageStatus.All, false);
			Assert.Equal(new[] { 1, 2 }, messages.Select(m => m.Index));
			Assert.Equal("hellohello", messages[0].Text);
			Assert.Equal(MessageStatus.Unread, messages[0].Status);
			Assert.Equal("hellohello", device.GetMessage(1).Text);
			Assert.Equal(MessageStatus.Read, device.GetMessage(1).Status);
			Assert.True(device.DeleteMessage(1, true));
			Assert.False(File.Exists(Path.Combine(Inbox, "1.pdu")));
			Assert.False(device.DeleteMessage(1, true));
			device.Stop();

			GsmDevice receiving = Started(SyncOptions.All);
			List<SmsMessage> received = new List<SmsMessage>();
			receiving.MessageReceived += (s, e) => { lock (received) received.AddRange(e.Messages); };
			receiving.Start();
			File.WriteAllText(Path.Combine(Inbox, "3.pdu"), Deliver);
			Assert.True(Eventually(() => { lock (received) return received.Any(m => m.Index == 3); }));
			Assert.True(Eventually(() => !File.Exists(Path.Combine(Inbox, "3.pdu"))));
			Assert.Contains(receiving.GetMessages(MessageStatus.All), m => m.Index == 3 && m.PhoneNumber == "27838890001");
			receiving.Stop();
			WaitForThreads();
		}

		[Fact]
		public void AProfileFromTheConfigFileIsAppliedToThePort()
		{
			Start();
			string config = Path.Combine(Folder, "GsmLink.config");
			File.WriteAllText(config, "<configuration><profile name='Modem'><setting name='portName' value='COM1'/>" +
				"<setting name='baudRate' value='9600'/><setting name='parity' value='Even'/><setting name='stopBits' value='2'/>" +
				"<setting name='flowControl' value='XonXoff'/></profile></configuration>");
			SerialCommDriver driver = new SerialCommDriver(config, "Modem");
			driver.Start();
			Process stty = Process.Start(new ProcessStartInfo("stty", "-a -F " + Link) { UseShellExecute = false, RedirectStandardOutput = true });
			string settings = stty.StandardOutput.ReadToEnd();
			// The port is opened for exclusive access: a second open fails until the first is closed.
			ICommDriver second = CommDriverFactory.GetCommDriver("COM1");
			ApplicationException refused = Assert.Throws<ApplicationException>(() => second.Start());
			Assert.Equal("Cannot open serial port: COM1", refused.Message);
			driver.Stop();
			second.Start();
			second.Stop();
			// A pseudo-terminal keeps the speed and stop bits but not parity.
			Assert.Contains("speed 9600 baud", settings);
			Assert.Contains("cstopb", settings);
			Assert.DoesNotContain("-cstopb", settings);
			Assert.Contains(" ixon", settings);

			// A file that is not a serial port opens but cannot be set up: each try fails there, as
			// the failed one is closed again.
			File.WriteAllText(Path.Combine(Folder, "file"), "");
			Environment.SetEnvironmentVariable("GSMLINK_COM2", Path.Combine(Folder, "file"));
			ICommDriver file = CommDriverFactory.GetCommDriver("COM2");
			Assert.StartsWith("Cannot clear", Assert.Throws<ApplicationException>(() => file.Start()).Message);
			Assert.StartsWith("Cannot clear", Assert.Throws<ApplicationException>(() => file.Start()).Message);
		}
	}
}
