using System;

namespace GsmLink
{
	/// <summary>
	/// Kind of an SMS message PDU.
	/// </summary>
	public enum MessageType
	{
		/// <summary>A message received from the network (SMS-DELIVER).</summary>
		SmsDeliver = 0,
		/// <summary>A message to send (SMS-SUBMIT).</summary>
		SmsSubmit = 1
	}

	/// <summary>
	/// Status of a message; the values are the AT+CMGL / AT+CMGR status codes.
	/// </summary>
	public enum MessageStatus
	{
		/// <summary>Received, not read yet.</summary>
		Unread = 0,
		/// <summary>Received and read.</summary>
		Read = 1,
		/// <summary>Stored, not sent yet.</summary>
		Unsent = 2,
		/// <summary>Stored and sent.</summary>
		Sent = 3,
		/// <summary>Every message.</summary>
		All = 4
	}

	/// <summary>
	/// Memory of the device used for SMS messages.
	/// </summary>
	public enum MessageStorage
	{
		/// <summary>Not known.</summary>
		Unknown,
		/// <summary>The device's own memory.</summary>
		Device,
		/// <summary>The SIM card.</summary>
		Sim,
		/// <summary>Both memories.</summary>
		Both
	}

	/// <summary>
	/// Background work that a started GsmDevice does by itself.
	/// </summary>
	[Flags]
	public enum SyncOptions
	{
		/// <summary>No background work.</summary>
		None = 0,
		/// <summary>Raise the device's events.</summary>
		AutoNotify = 1,
		/// <summary>Queue messages to send and poll for new ones on a thread of its own.</summary>
		AutoSendReceive = 2,
		/// <summary>Delete received messages from the device.</summary>
		AutoDelete = 4,
		/// <summary>All of the above.</summary>
		All = AutoNotify | AutoSendReceive | AutoDelete
	}
}
