using System.Collections;

namespace GsmLink
{
	/// <summary>
	/// A thread-safe list of SMS messages (inbox, outbox, sent items). Enumerating callers lock
	/// SyncRoot themselves.
	/// </summary>
	public class SmsMessageCollection : IEnumerable
	{
		private ArrayList items = new ArrayList();

		/// <summary>
		/// Number of messages held.
		/// </summary>
		public int Count
		{
			get { lock (this.SyncRoot) { return this.items.Count; } }
		}

		/// <summary>
		/// Object to lock on while enumerating.
		/// </summary>
		public object SyncRoot
		{
			get { return this.items.SyncRoot; }
		}

		/// <summary>
		/// Appends a message.
		/// </summary>
		public void Add(SmsMessage message)
		{
			lock (this.SyncRoot) { this.items.Add(message); }
		}

		/// <summary>
		/// Inserts a message at the given position.
		/// </summary>
		public void Insert(int index, SmsMessage message)
		{
			lock (this.SyncRoot) { this.items.Insert(index, message); }
		}

		/// <summary>
		/// Takes the message at the given position out of the collection and returns it; null
		/// when there is none there.
		/// </summary>
		public SmsMessage GetMessage(int index)
		{
			lock (this.SyncRoot)
			{
				if (index < 0 || index >= this.items.Count) return null;
				SmsMessage message = (SmsMessage) this.items[index];
				this.items.RemoveAt(index);
				return message;
			}
		}

		/// <summary>
		/// Enumerates the messages.
		/// </summary>
		public IEnumerator GetEnumerator()
		{
			return this.items.GetEnumerator();
		}
	}
}
