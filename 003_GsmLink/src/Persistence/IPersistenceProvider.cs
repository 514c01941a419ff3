namespace GsmLink.Persistence
{
	/// <summary>
	/// Stores and retrieves SMS messages of a device.
	/// </summary>
	public interface IPersistenceProvider
	{
		/// <summary>
		/// Saves an sms into store
		/// </summary>
		void SaveMessage(string deviceName, SmsMessage message);

		/// <summary>
		/// Saves a lot of messages at once
		/// </summary>
		void SaveMessages(string deviceName, SmsMessage[] messages);

		/// <summary>
		/// Gets sms messages from store by device name and status
		/// </summary>
		SmsMessage[] GetMessages(string deviceName, MessageStatus status);
	}
}
