using System;

namespace GsmLink.Comm
{
	/// <summary>
	/// A link to a GSM device over which a GsmDevice sends AT commands.
	/// </summary>
	public interface ICommDriver
	{
		/// <summary>
		/// Whether the link is open.
		/// </summary>
		bool IsStarted { get; }

		/// <summary>
		/// Opens the link.
		/// </summary>
		void Start();

		/// <summary>
		/// Closes the link.
		/// </summary>
		void Stop();

		/// <summary>
		/// Sends a command and returns the reply read until one of the end tokens or the timeout.
		/// </summary>
		string Transact(string command, string[] endTokens, TimeSpan timeout);

		/// <summary>
		/// Sends the commands in turn, stopping at the first reply that does not match its
		/// success token, and returns the last reply.
		/// </summary>
		string Transact(string[] commands, string[][] endTokens, string[] successTokens,
			out string[] responses, TimeSpan pauseTime, TimeSpan timeout);
	}
}
