namespace GsmLink.Persistence
{
	/// <summary>
	/// Storage abstraction layer for SMS messages
	/// </summary>
	public abstract class PersistenceProvider : IPersistenceProvider
	{
		/// <summary>
		/// Saves an sms sms into store
		/// </summary>
		/// <param name="deviceName">Device name</param>
		/// <param name="message">SMS to store</param>
		public abstract void SaveMessage (string deviceName, SmsMessage message);

		/// <summary>
		/// Saves a lot of messages at once
		/// </summary>
		/// <param name="deviceName">Device name</param>
		/// <param name="messages">Messages to save</param>
		public abstract void SaveMessages (string deviceName, SmsMessage[] messages);

		/// <summary>
		/// Gets sms messages from store by device name and status
		/// </summary>
		/// <param name="deviceName">Device name</param>
		/// <param name="status">Message status</param>
		/// <returns>Messages</returns>
		public abstract SmsMessage[] GetMessages (string deviceName, MessageStatus status);
	}
}
