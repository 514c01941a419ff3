using System;

namespace GsmLink
{
	/// <summary>
	/// Data of the Swapped event: the device information held before the change.
	/// </summary>
	public class SwappedEventArgs : EventArgs
	{
		private string manufacturer;
		private string model;
		private string serialNumber;

		public SwappedEventArgs(string manufacturer, string model, string serialNumber)
		{
			this.manufacturer = manufacturer;
			this.model = model;
			this.serialNumber = serialNumber;
		}

		public string Manufacturer { get { return this.manufacturer; } }
		public string Model { get { return this.model; } }
		public string SerialNumber { get { return this.serialNumber; } }
	}

	/// <summary>
	/// Data of the BatteryLevelChanged event.
	/// </summary>
	public class BatteryLevelChangedEventArgs : EventArgs
	{
		private int batteryLevel;

		public BatteryLevelChangedEventArgs(int batteryLevel)
		{
			this.batteryLevel = batteryLevel;
		}

		public int BatteryLevel { get { return this.batteryLevel; } }
	}

	/// <summary>
	/// Data of the SignalQualityChanged event.
	/// </summary>
	public class SignalQualityChangedEventArgs : EventArgs
	{
		private int signalQuality;

		public SignalQualityChangedEventArgs(int signalQuality)
		{
			this.signalQuality = signalQuality;
		}

		public int SignalQuality { get { return this.signalQuality; } }
	}

	/// <summary>
	/// Data of the MessageReceived event: the messages just read from the device.
	/// </summary>
	public class MessageReceivedEventArgs : EventArgs
	{
		private SmsMessage[] messages;

		public MessageReceivedEventArgs(SmsMessage[] messages)
		{
			this.messages = messages;
		}

		public SmsMessage[] Messages { get { return this.messages; } }
	}

	/// <summary>
	/// Data of the SendMessageSucceeded and SendMessageFailed events.
	/// </summary>
	public class SendMessageResultEventArgs : EventArgs
	{
		private int retryCount;
		private SmsMessage message;

		public SendMessageResultEventArgs(int retryCount, SmsMessage message)
		{
			this.retryCount = retryCount;
			this.message = message;
		}

		public int RetryCount { get { return this.retryCount; } }
		public SmsMessage Message { get { return this.message; } }
	}
}
