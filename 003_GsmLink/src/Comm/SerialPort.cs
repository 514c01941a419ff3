using System;
using System.Collections;
using System.Text.RegularExpressions;

namespace GsmLink.Comm
{
	/// <summary>
	/// The SerialPort class contains properties and methods for working with serial ports.
	/// </summary>
	internal class SerialPort
	{
		// Serial Port Constants
		public const string DEFAULT_PORT_NAME = "COM1";
		/// <summary>
		/// Only the six rates accepted by the BaudRate setter are valid here; a default outside
		/// that list could not be set again through the property.
		/// </summary>
		public const int DEFAULT_BAUD_RATE = 19200;
		public const Parity DEFAULT_PARITY = Parity.None;
		public const DataBits DEFAULT_DATA_BITS = DataBits.Eight;
		public const StopBits DEFAULT_STOP_BITS = StopBits.One;
		public const FlowControl DEFAULT_FLOW_CONTROL = FlowControl.None;
		public const int DEFAULT_BUFFER_SIZE = 1024;
		/// <summary>
		/// Milliseconds, used as the constant part of the total read timeout set in InternalOpen.
		/// </summary>
		public const int DEFAULT_READ_TIMEOUT = 500;
		public const int DEFAULT_WRITE_TIMEOUT = 500;

		// Serial Port instance variables
		private SerialCommAPI.DCB dcb; /// Device Control Block for serial port
		/// <summary>
		/// Read from the port on open so that any field not assigned in InternalOpen keeps the
		/// driver's current value.
		/// </summary>
		private SerialCommAPI.COMMTIMEOUTS timeouts; /// serial port I/O timout structure
		/// <summary>
		/// Every setter and LoadDefaults refuse to run while this is true, so settings can only
		/// change between Close and the next open.
		/// </summary>
		private Boolean isOpen = false; /// is the serial port open?
		/// <summary>
		/// InternalClear checks this handle rather than isOpen, which lets InternalOpen clear the
		/// port before isOpen becomes true.
		/// </summary>
		private IntPtr handle = SerialCommAPI.INVALID_HANDLE_VALUE; /// serial port handle. Gets assigned in "Open" method.
		private String portName = DEFAULT_PORT_NAME;
		private Int32 baudRate = DEFAULT_BAUD_RATE;
		private Parity parity = DEFAULT_PARITY;
		private DataBits dataBits = DEFAULT_DATA_BITS;
		private StopBits stopBits = DEFAULT_STOP_BITS;
		private FlowControl flowControl = DEFAULT_FLOW_CONTROL;
		private Int32 inputBufferSize = DEFAULT_BUFFER_SIZE;
		private Int32 outputBufferSize = DEFAULT_BUFFER_SIZE;
		private Int32 readTimeout = DEFAULT_READ_TIMEOUT;
		private Int32 writeTimeout = DEFAULT_WRITE_TIMEOUT;
	
		/// <summary>
		/// Constructor. Sets serial port to default settings.
		/// </summary>
		public SerialPort()
		{
		}

		/// <summary>
		/// Constructor. Sets serial port settings based on passed parameters.
		/// Other settings get the default value.
		/// </summary>
		/// <param name="portName">communications port such as COM1</param>
		public SerialPort(String portName)
		{
			// Goes through the property so the same null, blank and pattern checks apply as for a
			// later assignment.
			this.PortName = portName;
		}

		/// <summary>
		/// Constructor. Sets serial port settings based on passed parameters.
		/// Other settings get the default value.
		/// </summary>
		/// <param name="portName">communications port such as COM1</param>
		/// <param name="baudRate">2400, 4800, 9600, 19200, 38400, 57600</param>
		/// <param name="dataBits">5,6,7,8</param>
		/// <param name="parity">None, Odd, Even, Mark, Space</param>
		/// <param name="stopBits">One, OnePointFive, Two</param>
		public SerialPort(String portName, Int32 baudRate,
			DataBits dataBits, Parity parity, StopBits stopBits)
		{
			this.PortName = portName;
			this.BaudRate = baudRate;
			this.DataBits = dataBits;
			this.Parity = parity;
			this.StopBits = stopBits;
		}
		
		/// <summary>
		/// Constructor. Sets serial port settings based on passed parameters.
		/// Other settings get the default value.
		/// </summary>
		/// <param name="portName">communications port such as COM1</param>
		/// <param name="baudRate">2400, 4800, 9600, 19200, 38400, 57600</param>
		/// <param name="dataBits">5,6,7,8</param>
		/// <param name="parity">None, Odd, Even, Mark, Space</param>
		/// <param name="stopBits">One, OnePointFive, Two</param>
		/// <param name="flowControl">None, XonXoff, CtsRts, DsrDtr</param>
		public SerialPort(String portName, Int32 baudRate, 
			DataBits dataBits, Parity parity, StopBits stopBits, 
			FlowControl flowControl)
		{
			this.PortName = portName;
			this.BaudRate = baudRate;
			this.DataBits = dataBits;
			this.Parity = parity;
			this.StopBits = stopBits;
			this.FlowControl = flowControl;
		}
	
		/// <summary>
		/// Constructor. Sets serial port settings based on passed parameters.
		/// Other settings get the default value.
		/// </summary>
		/// <param name="portName">communications port such as COM1</param>
		/// <param name="baudRate">2400, 4800, 9600, 19200, 38400, 57600</param>
		/// <param name="dataBits">5,6,7,8</param>
		/// <param name="parity">None, Odd, Even, Mark, Space</param>
		/// <param name="stopBits">One, OnePointFive, Two</param>
		/// <param name="flowControl">None, XonXoff, CtsRts, DsrDtr</param>
		/// <param name="readTimeout">in milliseconds</param>
		/// <param name="writeTimeout">in milliseconds</param>
		public SerialPort(String portName, Int32 baudRate, 
			DataBits dataBits, Parity parity, StopBits stopBits, 
			FlowControl flowControl, Int32 readTimeout, Int32 writeTimeout)
		{
			this.PortName = portName;
			this.BaudRate = baudRate;
			this.DataBits = dataBits;
			this.Parity = parity;
			this.StopBits = stopBits;
			this.FlowControl = flowControl;
			this.ReadTimeout = readTimeout;
			this.WriteTimeout = writeTimeout;
		}
	
		/// <summary>
		/// Constructor. Sets serial port settings based on passed parameters.
		/// Other settings get the default value.
		/// </summary>
		/// <param name="portName">communications port such as COM1</param>
		/// <param name="baudRate">2400, 4800, 9600, 19200, 38400, 57600</param>
		/// <param name="dataBits">5,6,7,8</param>
		/// <param name="parity">None, Odd, Even, Mark, Space</param>
		/// <param name="stopBits">One, OnePointFive, Two</param>
		/// <param name="flowControl">None, XonXoff, CtsRts, DsrDtr</param>
		/// <param name="readTimeout">in milliseconds</param>
		/// <param name="writeTimeout">in milliseconds</param>
		/// <param name="inputBufferSize">in bytes</param>
		/// <param name="outputBufferSize">in bytes</param>
		public SerialPort(String portName, Int32 baudRate, 
			DataBits dataBits, Parity parity, StopBits stopBits, 
			FlowControl flowControl, Int32 readTimeout, Int32 writeTimeout, 
			Int32 inputBufferSize, Int32 outputBufferSize)
		{
			this.PortName = portName;
			this.BaudRate = baudRate;
			this.DataBits = dataBits;
			this.Parity = parity;
			this.StopBits = stopBits;
			this.FlowControl = flowControl;
			this.ReadTimeout = readTimeout;
			this.WriteTimeout = writeTimeout;
			this.InputBufferSize = inputBufferSize;
			this.OutputBufferSize = outputBufferSize;
		}
	
		/// <summary>
		/// Finalizer. Will close serial port only if it is open.
		/// </summary>
		~SerialPort()
		{
			// An exception escaping a finalizer would end the process, so every failure from Close
			// is swallowed here.
			try
			{
				if (this.isOpen)
					this.Close();
			}
			catch
			{
				// Do nothing - cannot throw exception from destructor
			}
		}
	
		/// <summary>
		/// Gets whether the serial port is open.
		/// </summary>
		public Boolean IsOpen
		{
			get
			{
				return this.isOpen;
			}
		}
	
		/// <summary>
		/// Gets or sets the serial port's communications port.
		/// </summary>
		public String PortName
		{
			get
			{
				return this.portName;
			}
			set
			{
				// A non-null value that does not match the COM pattern gets the same message as a
				// null or blank one.
				if (!this.isOpen)
				{
					// only changable while serial port is closed
					if (value != null && value.ToString() != "" &&
						Regex.IsMatch(value.ToUpper(), @"COM\d+"))
					{
						this.portName = value.ToString();
					}
					else
						throw new ApplicationException("The PortName property cannot be null or blank.");
				}
				else
					throw new ApplicationException("Cannot change settings while serial port is open.");
			}
		}

		/// <summary>
		/// Gets or sets the Baud Rate of the serial port.
		/// Valid settings are 2400,4800,9600,19200,38400,57600
		/// </summary>
		public Int32 BaudRate
		{
			get
			{
				return this.baudRate;
			}
			
			set
			{
				if (!this.isOpen)
				{
					// only changable while serial port is closed
					switch (value)
					{
						case (int)2400:
						case (int)4800:
						case (int)9600:
						case (int)19200:
						case (int)38400:
						case (int)57600:
							this.baudRate = value;
							break;
						default:
							throw new ApplicationException(value + " is not a valid BaudRate value.");
					}
				}
				else
					throw new ApplicationException("Cannot change settings while serial port is open.");
			}
		}
	
		/// <summary>
		/// Gets or sets the Data Bits used by the serial port.
		/// Valid settings: Five, Six, Seven, Eight
		/// </summary>
		public DataBits DataBits
		{
			get
			{
				return this.dataBits;
			}
			
			set
			{
				if (!this.isOpen)
				{
					// only changable while serial port is closed
					switch (value)
					{
						case DataBits.Five:
						case DataBits.Six:
						case DataBits.Seven:
						case DataBits.Eight:
							this.dataBits = value;
							break;
						default:
							throw new ApplicationException(value + " is not a valid DataBits value.");
					}
				}
				else
					throw new ApplicationException("Cannot change settings while serial port is open.");
			}
		}
	
		/// <summary>
		/// Gets or sets the Parity setting used by the serial port.
		/// Valid settings: None, Odd, Even, Mark, Space
		/// </summary>
		public Parity Parity
		{
			get
			{
				return this.parity;
			}
			
			set
			{
				if (!this.isOpen)
				{
					// only changable while serial port is closed
					switch (value)
					{
						case Parity.None:
						case Parity.Odd:
						case Parity.Even:
						case Parity.Mark:
						case Parity.Space:
							this.parity = value;
							break;
						default:
							throw new ApplicationException(value + " is not a valid Parity value.");
					}
				}
				else
					throw new ApplicationException("Cannot change settings while serial port is open.");
			}
		}
	   
		/// <summary>
		/// Gets or sets the number of stop bits used by the serial port.
		/// Valid settings: One, OnePointFive, Two
		/// </summary>
		public StopBits StopBits
		{
			get
			{
				return this.stopBits;
			}
			
			set
			{
				if (!this.isOpen)
				{
					// only changable while serial port is closed
					switch (value)
					{
						case StopBits.One:
						case StopBits.OnePointFive:
						case StopBits.Two:
							this.stopBits = value;
							break;
						default:
							throw new ApplicationException(value + " is not a valid StopBits value.");
					}
				}
				else
					throw new ApplicationException("Cannot change settings while serial port is open.");
			}
		}
	
		/// <summary>
		/// Gets or sets the Handshaking protocol used by the serial port.
		/// Valid settings: None, XonXoff, CtsRts, DsrDtr
		/// </summary>
		public FlowControl FlowControl
		{
			get
			{
				return this.flowControl;
			}
			
			set
			{
				if (!this.isOpen)
				{
					// only changable while serial port is closed
					switch (value)
					{
						case FlowControl.None:
						case FlowControl.XonXoff:
						case FlowControl.CtsRts:
						case FlowControl.DsrDtr:
							this.flowControl = value;
							break;
						default:
							throw new ApplicationException(value + " is not a valid FlowControl value.");
					}
				}
				else
					throw new ApplicationException("Cannot change settings while serial port is open.");
			}
		}

		/// <summary>
		/// Gets or sets the size of the serial port's input buffer.
		/// </summary>
		public Int32 InputBufferSize
		{
			get
			{
				return this.inputBufferSize;
			}
			
			set
			{
				if (!this.isOpen)
				{
					if (value > 0)
						this.inputBufferSize = value;
					else
						throw new ApplicationException(value + " is not a valid InputBufferSize value.");
				}
				else
					throw new ApplicationException("Cannot change settings while serial port is open.");
			}
		}
	
		/// <summary>
		/// Gets or sets the size of the serial port's output buffer.
		/// </summary>
		public Int32 OutputBufferSize
		{
			get
			{
				return this.outputBufferSize;
			}
			
			set
			{
				if (!this.isOpen)
				{
					if (value > 0)
						this.outputBufferSize = value;
					else
						throw new ApplicationException(value + " is not a valid OutputBufferSize value.");
				}
				else
					throw new ApplicationException("Cannot change settings while serial port is open.");
			}
		}

		/// <summary>
		/// Gets or sets the value used to timeout reads on the serial port.
		/// </summary>
		public Int32 ReadTimeout
		{
			get
			{
				return this.readTimeout;
			}
			
			set
			{
				if (!this.isOpen)
				{
					// Zero is rejected, so a read can never be configured to return at once with
					// only the bytes already buffered.
					if (value > 0)
						this.readTimeout = value;
					else
						throw new ApplicationException(value + " is not a valid ReadTimeout value.");
				}
				else
					throw new ApplicationException("Cannot change settings while serial port is open.");
			}
		}
	
		/// <summary>
		/// Gets or sets the value used to timeout writes on the serial port.
		/// </summary>
		public Int32 WriteTimeout
		{
			get
			{
				return this.writeTimeout;
			}
			
			set
			{
				if (!this.isOpen)
				{
					if (value > 0)
						this.writeTimeout = value;
					else
						throw new ApplicationException(value + " is not a valid WriteTimeout value.");
				}
				else
					throw new ApplicationException("Cannot change settings while serial port is open.");
			}
		}

		/// <summary>
		/// Open the serial port with current settings.
		/// </summary>
		public void Open()
		{
			InternalOpen();
		}

		/// <summary>
		/// Open the serial port with current settings, but a different communications port.
		/// </summary>
		/// <param name="portName"></param>
		public void Open(String portName)
		{
			this.PortName = portName;
			InternalOpen();
		}

		/// <summary>
		/// Open the serial port with current settings, but using different communications port,
		/// baud rate, data bits, parity and stop bit values.
		/// </summary>
		/// <param name="portName">communications port such as COM1</param>
		/// <param name="baudRate">2400, 4800, 9600, 19200, 38400, 57600</param>
		/// <param name="dataBits">5,6,7,8</param>
		/// <param name="parity">None, Odd, Even, Mark, Space</param>
		/// <param name="stopBits">One, OnePointFive, Two</param>
		public void Open(String portName, Int32 baudRate, DataBits dataBits, 
			Parity parity, StopBits stopBits)
		{
			this.PortName = portName;
			this.BaudRate = baudRate;
			this.DataBits = dataBits;
			this.Parity = parity;
			this.StopBits = stopBits;
			InternalOpen();
		}
	
		/// <summary>
		/// Open the serial port with current settings, but using different communications port,
		/// baud rate, data bits, parity, stop bit and flow control values.
		/// </summary>
		/// <param name="portName">communications port such as COM1</param>
		/// <param name="baudRate">2400, 4800, 9600, 19200, 38400, 57600</param>
		/// <param name="dataBits">5,6,7,8</param>
		/// <param name="parity">None, Odd, Even, Mark, Space</param>
		/// <param name="stopBits">One, OnePointFive, Two</param>
		/// <param name="flowControl">None, XonXoff, CtsRts, DsrDtr</param>
		public void Open(String portName, Int32 baudRate, DataBits dataBits, 
			Parity parity, StopBits stopBits, FlowControl flowControl)
		{
			this.PortName = portName;
			this.BaudRate = baudRate;
			this.DataBits = dataBits;
			this.Parity = parity;
			this.StopBits = stopBits;
			this.FlowControl = flowControl;
			InternalOpen();
		}

		/// <summary>
		/// Open the serial port with current settings, but using different communications port,
		/// baud rate, data bits, parity, stop bit, flow control, read timeout and write timeout values.
		/// </summary>
		/// <param name="portName">communications port such as COM1</param>
		/// <param name="baudRate">2400, 4800, 9600, 19200, 38400, 57600</param>
		/// <param name="dataBits">5,6,7,8</param>
		/// <param name="parity">None, Odd, Even, Mark, Space</param>
		/// <param name="stopBits">One, OnePointFive, Two</param>
		/// <param name="flowControl">None, XonXoff, CtsRts, DsrDtr</param>
		/// <param name="readTimeout">in milliseconds</param>
		/// <param name="writeTimeout">in milliseconds</param>
		public void Open(String portName, Int32 baudRate, DataBits dataBits, 
			Parity parity, StopBits stopBits, FlowControl flowControl, 
			Int32 readTimeout, Int32 writeTimeout)
		{
			this.PortName = portName;
			this.BaudRate = baudRate;
			this.DataBits = dataBits;
			this.Parity = parity;
			this.StopBits = stopBits;
			this.FlowControl = flowControl;
			this.ReadTimeout = readTimeout;
			this.WriteTimeout = writeTimeout;
			InternalOpen();
		}

		/// <summary>
		/// Open the serial port with current settings, but using different communications port,
		/// baud rate, data bits, parity, stop bit, flow control, read timeout, write timeout,
		/// input buffer size and output buffer size values.
		/// </summary>
		/// <param name="portName">communications port such as COM1</param>
		/// <param name="baudRate">2400, 4800, 9600, 19200, 38400, 57600</param>
		/// <param name="dataBits">5,6,7,8</param>
		/// <param name="parity">None, Odd, Even, Mark, Space</param>
		/// <param name="stopBits">One, OnePointFive, Two</param>
		/// <param name="flowControl">None, XonXoff, CtsRts, DsrDtr</param>
		/// <param name="readTimeout">in milliseconds</param>
		/// <param name="writeTimeout">in milliseconds</param>
		/// <param name="inputBufferSize">in bytes</param>
		/// <param name="outputBufferSize">in bytes</param>
		public void Open(String portName, Int32 baudRate, DataBits dataBits, 
			Parity parity, StopBits stopBits, FlowControl flowControl, 
			Int32 readTimeout, Int32 writeTimeout, 
			Int32 inputBufferSize, Int32 outputBufferSize)
		{
			this.PortName = portName;
			this.BaudRate = baudRate;
			this.DataBits = dataBits;
			this.Parity = parity;
			this.StopBits = stopBits;
			this.FlowControl = flowControl;
			this.ReadTimeout = readTimeout;
			this.WriteTimeout = writeTimeout;
			this.InputBufferSize = inputBufferSize;
			this.OutputBufferSize = outputBufferSize;
			InternalOpen();
		}

		/// <summary>
		/// Opens the serial port with the current property settings.
		/// </summary>
		private void InternalOpen()
		{
			// Opening twice would leak the first handle, so a second open is refused instead.
			if (this.isOpen)
				throw new ApplicationException("Cannot open the serial port because it is already open.");

			// open serial port and get handle - uses Win32 API call
			// A serial port needs to be opened with the GENERIC_READ + GENERIC_WRITE
			// access codes, must be opened with OPEN_EXISTING creation flag, and
			// must be opened in non-overlapped mode (i.e., dwFlagsAndAttributes = 0).
			// The port is opened for exclusive access.
			// See Win32 documentation for more information...
			this.handle = SerialCommAPI.CreateFile(
				portName,
				SerialCommAPI.GENERIC_READ | SerialCommAPI.GENERIC_WRITE,
				0, // = exclusive acces
				IntPtr.Zero,
				SerialCommAPI.OPEN_EXISTING,
				0, // = non-overlapped I/O
				IntPtr.Zero);

			// Ensure port was opened successfully
			if (this.handle == SerialCommAPI.INVALID_HANDLE_VALUE)
			{
				throw new ApplicationException("Cannot open serial port: " + portName);
			}

			// Always attempt to clear the receive buffer, or you might
			// end up with a bunch of garbage characters which will result
			// in this class thinking that you don't have the proper number
			// of start and stop bits.
			Boolean bRet = this.InternalClear(true, true, true);
			if (!bRet)
			{
				throw this.SetupFailed("Cannot clear previous serial port errors and flush I/O buffers.");
			}
			
			// Get current DCB (Device Control Block) - uses Win32 API call.
			// See Win32 documentation for more information...
			bRet = SerialCommAPI.GetCommState(this.handle, out dcb);
			if (!bRet)
			{
				throw this.SetupFailed("Cannot get Device Control Block for serial port.");
			}

			// Make BuildCommDCB method parameters from the properties
			char parityChar = this.Parity.ToString()[0];
			String stopBitString = "";
			// The setter guarantees one of these three cases, so the string is never left empty.
			switch (this.StopBits)
			{
				case StopBits.One:
					stopBitString = "1";
					break;
				case StopBits.OnePointFive:
					stopBitString = "1.5";
					break;
				case StopBits.Two:
					stopBitString = "2";
					break;
			}

			// Build new DCB from properties
			// See Win32 documentation for more information...
			String dcbFormat = "baud={0} parity={1} data={2} stop={3}{4}";
			// With the defaults this gives "baud=19200 parity=N data=8 stop=1"; the data count is
			// the numeric value of the DataBits enum member.
			String dcbDefinition = String.Format(dcbFormat,
				this.baudRate, parityChar, (int)this.dataBits, stopBitString, FlowControlString(this.flowControl));
			// BuildCommDCB only changes the fields named in the string, so the rest of the DCB
			// read by GetCommState is kept.
			bRet = SerialCommAPI.BuildCommDCB(dcbDefinition, ref this.dcb);
			if (!bRet)
			{
				throw this.SetupFailed("Cannot build Device Control Block for serial port.");
			}

			// update and set new DCB (Device Control Block) to serial port - uses Win32 API call
			bRet = SerialCommAPI.SetCommState(this.handle, ref this.dcb);
			if (!bRet)
			{
				throw this.SetupFailed("Cannot set Device Control Block for serial port.");
			}
			
			// get current time-out settings of the serial port - uses Win32 API call
			bRet = SerialCommAPI.GetCommTimeouts(this.handle, out this.timeouts);
			if (!bRet)
			{
				throw this.SetupFailed("Cannot get COMMTIMEOUTS for the serial port.");
			}

			// make the new timeout settings of the serial port
			this.timeouts.ReadIntervalTimeout = 0; // no interval time-out
			// The total read timeout is multiplier times bytes requested plus the constant:
			// Read(1) with the default 500 ms waits at most 1 * 1 + 500 = 501 ms.
			this.timeouts.ReadTotalTimeoutMultiplier = 1;
			this.timeouts.ReadTotalTimeoutConstant = (uint)readTimeout;
			// Same rule for writes: sending 100 bytes with the default 500 ms allows up to 100 * 1
			// + 500 = 600 ms.
			this.timeouts.WriteTotalTimeoutMultiplier = 1;
			this.timeouts.WriteTotalTimeoutConstant = (uint)writeTimeout;

			// set time-out settings of the serial port - uses Win32 API call
			bRet = SerialCommAPI.SetCommTimeouts(this.handle, ref this.timeouts);
			if (!bRet)
			{
				throw this.SetupFailed("Cannot set timeout values for the serial port.");
			}
			
			// set buffer sizes - uses Win32 API call
			bRet = SerialCommAPI.SetupComm(this.handle, 
				(uint)this.inputBufferSize, (uint)this.outputBufferSize);
			if (!bRet)
			{
				throw this.SetupFailed("Cannot set the sizes of the serial port's I/O buffers.");
			}
		
			// all done
			this.isOpen = true;
		}

		/// <summary>
		/// Closes the handle of a port whose setup failed, so that the port can be opened again,
		/// and gives the exception to throw.
		/// </summary>
		private ApplicationException SetupFailed(String message)
		{
			SerialCommAPI.CloseHandle(this.handle);
			this.handle = SerialCommAPI.INVALID_HANDLE_VALUE;
			return new ApplicationException(message);
		}

		/// <summary>
		/// The handshake settings of a flow control in the mode syntax BuildCommDCB reads; with none
		/// named, BuildCommDCB turns handshaking off.
		/// </summary>
		private static String FlowControlString(FlowControl flowControl)
		{
			switch (flowControl)
			{
				case FlowControl.XonXoff:
					return " xon=on";
				case FlowControl.CtsRts:
					return " octs=on rts=hs";
				case FlowControl.DsrDtr:
					return " odsr=on dtr=hs";
				default:
					return "";
			}
		}

		/// <summary>
		/// Close serial port, if it is open. 
		/// Does nothing if serial port is closed.
		/// </summary>
		public void Close()
		{
			if (this.isOpen)
			{	
				// let other methods know that port is closed
				this.isOpen = false;
				
				// close serial port - uses Win32 API call
				if (this.handle != SerialCommAPI.INVALID_HANDLE_VALUE)
					if (!SerialCommAPI.CloseHandle(this.handle))
						throw new ApplicationException("Cannot close the serial port.");
			}
		}

		/// <summary>
		/// Load Default serial port settings.
		/// Once settings are loaded, you must reopen the
		/// port for the settings to take effect.
		/// </summary>
		public void LoadDefaults()
		{
			if (!this.isOpen)
			{	
				// Fields are written directly, not through the setters, so no validation runs; the
				// constants are expected to be valid values.
				this.handle = SerialCommAPI.INVALID_HANDLE_VALUE;
				this.portName = DEFAULT_PORT_NAME;
				this.baudRate = DEFAULT_BAUD_RATE;
				this.parity = DEFAULT_PARITY;
				this.dataBits = DEFAULT_DATA_BITS;
				this.stopBits = DEFAULT_STOP_BITS;
				this.flowControl = DEFAULT_FLOW_CONTROL;
				this.inputBufferSize = DEFAULT_BUFFER_SIZE;
				this.outputBufferSize = DEFAULT_BUFFER_SIZE;
				this.readTimeout = DEFAULT_READ_TIMEOUT;
				this.writeTimeout = DEFAULT_WRITE_TIMEOUT;
			}
			else
			{
				throw new ApplicationException("Cannot change serial port settings while it is open.");
			}
		}
	
		/// <summary>
		/// Read the specified number of bytes from the serial port.
		/// Uses the serial port's built-in I/O buffer.
		/// Usually used when you KNOW in advance the number of bytes
		/// that need to be read from the serial port.
		/// Use the Read() method instead if you don't know the number
		/// of bytes to read in advance.
		/// </summary>
		public byte[] Read(Int32 numberOfBytesToRead)
		{
			if (!this.isOpen)
			{
				throw new ApplicationException("Cannot invoke the Read method on the SerialPort instance because the serial port is not open.");
			}
			else
			{
				// A count of zero or less returns an empty array without touching the port.
				if (numberOfBytesToRead > 0)
				{
					// create buffer to hold bytes
					byte[] bytes = new byte[numberOfBytesToRead];
					UInt32 bytesRead;

					// read bytes - uses Win32 API call
					if (SerialCommAPI.ReadFile(this.handle, bytes, (UInt32)numberOfBytesToRead, out bytesRead, IntPtr.Zero))
					{
						// resize array if necessary so that size = bytesRead
						if (bytesRead < numberOfBytesToRead)
						{
							byte[] b = new byte[bytesRead];
							Array.Copy(bytes, b, (int)bytesRead);
							bytes = b;
						}
					}
					else
						throw new ApplicationException("Cannot read data from serial port.");

					return bytes;
				}
				else
					return new byte[0];
			}
		}
	
		/// <summary>
		// Read from serial port buffers until no more bytes in it.
		/// </summary>
		public byte[] Read()
		{
			if (!this.isOpen)
			{
				throw new ApplicationException("Cannot invoke the Read method on the SerialPort instance because the serial port is not open.");
			}
			else
			{
				// Stays null when no byte arrives, so callers get null rather than an empty array
				// for an idle port.
				byte[] data = null;
				ArrayList bytes = new ArrayList();
			
				// read until no more bytes
				while (true)
				{ 
					// One byte per call, so each call waits up to the total read timeout; the loop
					// ends at the first gap of about 501 ms with the defaults.
					data = this.Read(1);
					// A zero-length result means the read timed out, which is the only way this
					// loop ends without an exception.
					if (data.GetLength(0) == 1)
						bytes.Add(data[0]);
					else
						break;
				}

				// did we read any bytes off the port?
				if (bytes.Count > 0)
				{
					// copy ArrayList of bytes into byte[]
					data = new Byte[bytes.Count];
					bytes.CopyTo(data);
				}

				return data;
			}
		}

		/// <summary>
		/// Write the specified buffer (byte[]) to the serial port.
		/// Returns true if succesful, false otherwise.
		/// </summary>
		public Boolean Write(byte[] bytes)
		{
			if (!this.isOpen)
			{
				throw new ApplicationException("Cannot invode the Write method on the SerialPort instance because the serial port is not open.");
			}
			else
			{
				Boolean bRet = false;
				// A null or empty buffer throws rather than returning false.
				if (bytes != null && bytes.GetLength(0) > 0)
				{
					// write data to port - uses Win32 API call
					UInt32 bytesWritten;
					bRet = SerialCommAPI.WriteFile(this.handle, bytes, 
						(UInt32)bytes.GetLength(0), out bytesWritten, IntPtr.Zero);
					
					// WriteFile returns true even if only part of the
					// data was written because of a timeout,
					// so we need to check if that was the case...
					if (bRet && bytesWritten < bytes.GetLength(0))
						bRet = false;
				}
				else
				{
					throw new ApplicationException("No data to write to serial port.");
				}
	
				return bRet;
			}
		}
	
		/// <summary>
		/// Clears all the errors on the serial I/O buffers.
		/// </summary>
		private Boolean InternalClear(Boolean clearRx, Boolean clearTx,
			Boolean clearErrors)
		{
			if (this.handle == SerialCommAPI.INVALID_HANDLE_VALUE)
			{
				throw new ApplicationException("Cannot clear serial port errors and flush out input and output buffers because the serial port is not open.");
			}

			UInt32 dwErrs;
			Boolean bRet = false;

			// ClearCommError also resets the port's error state; until that happens further reads
			// and writes on the port can fail.
			if (clearErrors)
			{
				// clear any previous error conditions - uses Win32 API call
				bRet = SerialCommAPI.ClearCommError(this.handle, out dwErrs, IntPtr.Zero);
				if (!bRet)
					return false;
			}

			// A flags value of 0 is still passed to PurgeComm when both clearRx and clearTx are
			// false.
			UInt32 flags = (uint)(clearRx ? SerialCommAPI.PURGE_RXCLEAR : 0);
			flags |= (uint)(clearTx ? SerialCommAPI.PURGE_TXCLEAR : 0);

			// purge I/O buffers - uses Win32 API call
			bRet = SerialCommAPI.PurgeComm(this.handle, flags);

			return bRet;
		}
		
		/// <summary>
		/// Clears all the errors on the serial I/O buffers -
		/// clears receive buffer, transmit buffer and all error conditions.
		/// Returns true if all were cleared, false otherwise.
		/// </summary>
		public Boolean Clear()
		{
			// Unlike InternalClear, the public overloads check isOpen, so they throw on a closed
			// port even if a handle value is still stored.
			if (this.isOpen)
			{
				Boolean bRet = InternalClear(true, true, true);
				return bRet; 
			}
			else
			{
				throw new ApplicationException("Cannot invode the Clear method on the SerialPort instance because the serial port is not open.");
			}
		}
		
		/// <summary>
		/// Clears the serial port's receive buffer,
		/// transmit buffer and all error conditions.
		/// Returns true if all were cleared, false otherwise.
		/// </summary>
		public Boolean Clear(Boolean clearRx, Boolean clearTx, 
			Boolean clearErrors)
		{
			if (this.isOpen)
			{
				Boolean bRet = InternalClear(clearRx, clearTx, clearErrors);
				return bRet; 
			}
			else
			{
				throw new ApplicationException("Cannot invode the Clear method on the SerialPort instance because the serial port is not open.");
			}
		}
	}
}
