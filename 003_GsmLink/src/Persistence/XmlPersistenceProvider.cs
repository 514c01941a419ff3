using System;

namespace GsmLink.Persistence
{
	/// <summary>
	/// Provides persistence for sms messages in XML format.
	/// </summary>
	public class XmlPersistenceProvider : PersistenceProvider
	{
		/// <summary>
		/// Saves an sms sms into store
		/// </summary>
		/// <param name="deviceName">Device name</param>
		/// <param name="message">SMS to store</param>
		/// <exception cref="System.NotImplementedException">Always thrown; the method is not implemented yet.</exception>
		public override void SaveMessage(string deviceName, SmsMessage message)
		{
			// Every save through the XML provider throws, so a caller must choose another
			// PersistenceProvider for now.
			throw new System.NotImplementedException("This method is not yet implemented.");
		}

		/// <summary>
		/// Saves a lot of messages at once
		/// </summary>
		/// <param name="deviceName">Device name</param>
		/// <param name="messages">Messages to save</param>
		/// <exception cref="System.NotImplementedException">Always thrown; the method is not implemented yet.</exception>
		public override void SaveMessages(string deviceName, SmsMessage[] messages)
		{
			// The batch save throws before looking at its arguments, so even a null or empty array
			// fails.
			throw new System.NotImplementedException("This method is not yet implemented.");
		}

		/// <summary>
		/// Gets sms messages from store by device name and status
		/// </summary>
		/// <param name="deviceName">Device name</param>
		/// <param name="status">Message status</param>
		/// <returns>Messages</returns>
		/// <exception cref="System.NotImplementedException">Always thrown; the method is not implemented yet.</exception>
		public override SmsMessage[] GetMessages (string deviceName, MessageStatus status)
		{
			// Reads throw too, so no status filter can be relied upon until this provider is
			// implemented.
			throw new System.NotImplementedException("This method is not yet implemented.");
		}
	}
}
