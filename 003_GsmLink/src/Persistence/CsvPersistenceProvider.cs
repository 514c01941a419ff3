using System;

namespace GsmLink.Persistence
{
	/// <summary>
	/// Provides persistence for sms messages in CSV format.
	/// </summary>
	public class CsvPersistenceProvider : PersistenceProvider
	{
		/// <summary>
		/// Saves an sms sms into store
		/// </summary>
		/// <param name="deviceName">Device name</param>
		/// <param name="message">SMS to store</param>
		/// <exception cref="System.NotImplementedException">Always thrown; the method is not implemented yet.</exception>
		public override void SaveMessage(string deviceName, SmsMessage message)
		{
			// Callers must not route saves through this provider yet; every call ends in an
			// exception.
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
			// The batch save does not fall back to SaveMessage; both paths throw, even for an
			// empty array.
			throw new System.NotImplementedException("This method is not yet implemented.");
		}

		/// <summary>
		/// Gets sms messages from store by device name and status
		/// </summary>
		/// <param name="deviceName">Device name</param>
		/// <param name="status">Message status</param>
		/// <returns>Messages</returns>
		/// <exception cref="System.NotImplementedException">Always thrown; the method is not implemented yet.</exception>
		public override SmsMessage[] GetMessages(string deviceName, MessageStatus status)
		{
			// No empty array is returned as a fallback, so reads fail the same way as writes.
			throw new System.NotImplementedException("This method is not yet implemented.");
		}
	}
}
