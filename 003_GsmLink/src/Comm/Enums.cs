namespace GsmLink.Comm
{
	/// <summary>
	/// Parity of a serial port; BuildCommDCB takes the first letter of the name.
	/// </summary>
	public enum Parity
	{
		None,
		Odd,
		Even,
		Mark,
		Space
	}

	/// <summary>
	/// Number of data bits of a serial port; the value is the number of bits.
	/// </summary>
	public enum DataBits
	{
		Five = 5,
		Six = 6,
		Seven = 7,
		Eight = 8
	}

	/// <summary>
	/// Number of stop bits of a serial port.
	/// </summary>
	public enum StopBits
	{
		One,
		OnePointFive,
		Two
	}

	/// <summary>
	/// Handshake of a serial port.
	/// </summary>
	public enum FlowControl
	{
		None,
		XonXoff,
		CtsRts,
		CtsDtr,
		DsrRts,
		DsrDtr
	}
}
