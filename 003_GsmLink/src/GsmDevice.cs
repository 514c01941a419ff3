using System;
using System.Collections;
using System.Text.RegularExpressions;
using System.Timers;
using System.Threading;
using System.Windows.Forms;
using GsmLink.Comm;
using GsmLink.Persistence;

namespace GsmLink
{
	#region Delegates declarations
	/// <summary>
	/// Represents the method that will handle the Swapped event of a GsmDevice.
	/// </summary>
	/// <param name="sender">The GsmDevice that raised the event.</param>
	/// <param name="e">An instance of SwappedEventArgs that contains the new information.</param>
	public delegate void SwappedEventHandler(object sender, SwappedEventArgs e);
	/// <summary>
	/// Represents the method that will handle the BatteryLevelChanged event of a GsmDevice.
	/// </summary>
	/// <param name="sender">The GsmDevice that raised the event.</param>
	/// <param name="e">An instance of BatteryLevelChangedEventArgs that contains the new battery level.</param>
	public delegate void BatteryLevelChangedEventHandler(object sender, BatteryLevelChangedEventArgs e);
	/// <summary>
	/// Represents the method that will handle the SignalQualityChanged event of a GsmDevice.
	/// </summary>
	/// <param name="sender">The GsmDevice that raised the event.</param>
	/// <param name="e">An instance of SignalQualityChangedEventArgs that contains the new signal quality.</param>
	public delegate void SignalQualityChangedEventHandler(object sender, SignalQualityChangedEventArgs e);
	/// <summary>
	/// Represents the method that will handle the MessageReceived event of a GsmDevice.
	/// </summary>
	/// <param name="sender">The GsmDevice that raised the event.</param>
	/// <param name="e">An instance of MessageReceivedEventArgs that contains the new message.</param>
	public delegate void MessageReceivedEventHandler(object sender, MessageReceivedEventArgs e);
	/// <summary>
	/// Represents the method that will handle the SendMessageSucceeded and SendMessageFailed events of a GsmDevice.
	/// </summary>
	/// <param name="sender">The GsmDevice that raised the event.</param>
	/// <param name="e">An instance of SendMessageResultEventArgs that contains the result information.</param>
	public delegate void SendMessageResultEventHandler(object sender, SendMessageResultEventArgs e);
	#endregion

	/// <summary>
	/// This class is the main interface between Gsmlink libraries and a GSM device.
	/// </summary>
	public class GsmDevice
	{
		#region Events related members

		private event EventHandler EVENT_Connected;
		private event EventHandler EVENT_Disconnected;
		private event SwappedEventHandler EVENT_Swapped;
		private event BatteryLevelChangedEventHandler EVENT_BatteryLevelChanged;
		private event SignalQualityChangedEventHandler EVENT_SignalQualityChanged;
		private event MessageReceivedEventHandler EVENT_MessageReceived;
		private event SendMessageResultEventHandler EVENT_SendMessageSucceeded;
		private event SendMessageResultEventHandler EVENT_SendMessageFailed;

		#endregion

		#region Members

		private string name = "";
		private string manufacturer = "";
		private string model = "";
		private string serialNumber = "";
		private int batteryLevel = -1;
		private bool isUsingBattery = false;
		private int signalQuality = -1;

		private ICommDriver commDriver = null;
		private IPersistenceProvider persistenceProvider = null;

		private bool isStarted = false;
		private bool isConnected = false;
		private bool asyncTasksStarted = false;
		private bool supportsPduMode = false;

		private int sendMessageRetryCount = 3;
		private MessageStorage messageStorage = MessageStorage.Device;
		private SyncOptions syncOptions = SyncOptions.All;

		private Thread notifyThread = null;
		private Thread sendReceiveThread = null;
		private ManualResetEvent notifySignal = null;
		private ManualResetEvent sendReceiveSignal = null;
		private Queue notifyQueue = Queue.Synchronized(new Queue());

		private SmsMessageCollection inbox = new SmsMessageCollection();
		private SmsMessageCollection outbox = new SmsMessageCollection();
		private SmsMessageCollection sent = new SmsMessageCollection();

		#endregion

		#region Constructors and Destructor

		/// <summary>
		/// Initializes a new instance of the GsmDevice class.
		/// </summary>
		public GsmDevice()
		{
		}
		
		/// <summary>
		/// Initializes a new instance of the GsmDevice class with a specified name.
		/// </summary>
		/// <param name="name">A arbitrary name for the GsmDevice instance.</param>
		public GsmDevice(string name)
		{
			// set the name of the GSM device
			this.Name = name;
		}
		
		/// <summary>
		/// Initializes a new instance of the GsmDevice class with a specified name and a comm driver.
		/// </summary>
		/// <param name="name">A arbitrary name for the GsmDevice instance.</param>
		/// <param name="commDriver">An instance of a class that implements the ICommDriver interface and allow the communication with the GSM device.</param>
		public GsmDevice(string name, ICommDriver commDriver)
		{
			// set the name of the GSM device
			this.Name = name;
			// set the comm driver
			this.CommDriver = commDriver;
		}
		
		/// <summary>
		/// Initializes a new instance of the GsmDevice class with a specified name, comm driver and persistence provider.
		/// </summary>
		/// <param name="name">A arbitrary name for the GsmDevice instance.</param>
		/// <param name="commDriver">An instance of a class that implements the ICommDriver interface and allow the communication with the GSM device.</param>
		/// <param name="persistenceProvider">An instance of a class that store and retrieve SMS message to/from a persistent storage (eg. a database, a file, and so on).</param>
		public GsmDevice(string name, ICommDriver commDriver, IPersistenceProvider persistenceProvider)
		{
			// set the name of the GSM device
			this.Name = name;
			// set the comm driver
			this.CommDriver = commDriver;
			// set the persistence provider
			this.PersistenceProvider = persistenceProvider;
		}

		/// <summary>
		/// GsmDevice class destructor.
		/// </summary>
		~GsmDevice()
		{
			// if the GSM device has been started, stop it and release all resources.
			if (this.isStarted) this.Stop();
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets a user-defined name for the GsmDevice.
		/// </summary>
		public string Name
		{
			get
			{
				// get the name of this GSM device
				return this.name;
			}
			set
			{
				// set the name of this GSM device
				if (value != null) this.name = value; else
				{
					// raise an exception
					string msg = "The Name property cannot be null.";
					throw new ApplicationException(msg);
				}
			}
		}

		/// <summary>
		/// Gets a string that contains the name of the manufacturer of the GSM device.
		/// </summary>
		public string Manufacturer
		{
			get
			{
				// get the manufacturer of this GSM device
				return this.manufacturer;
			}
		}

		/// <summary>
		/// Gets a string that contains the model of the GSM device.
		/// </summary>
		public string Model
		{
			get
			{
				// get the model of this GSM device
				return this.model;
			}
		}

		/// <summary>
		/// Gets a string that contains the serial number of the GSM device.
		/// </summary>
		public string SerialNumber
		{
			get
			{
				// get the serial number of this GSM device
				return this.serialNumber;
			}
		}
		
		/// <summary>
		/// Gets a value that indicates whether the GSM device is using the battery or it's connected to the mains.
		/// </summary>
		public bool IsUsingBattery
		{
			get
			{
				// get a value that indicates whether the GSM device is using its battery
				return this.isUsingBattery;
			}
		}

		/// <summary>
		/// Gets the current battery level of the GSM device.
		/// </summary>
		/// <remarks>
		/// The value of this property ranges from 0 (battery empty) to 100 (battery full or device
		/// is connected to the mains).
		/// </remarks>
		public int BatteryLevel
		{
			get
			{
				// get the the current battery level
				return this.batteryLevel;
			}
		}

		/// <summary>
		/// Gets the current signal quality of the GSM device.
		/// </summary>
		/// <remarks>
		/// The value of this property ranges from 0 (poor signal quality) to 100 (excellent signal quality).
		/// </remarks>
		public int SignalQuality
		{
			get
			{
				// get the current signal quality
				return this.signalQuality;
			}
		}
		
		/// <summary>
		/// Gets or sets an instance of a class that allow the communication with the GSM device.
		/// </summary>
		/// <remarks>
		/// The CommDriver class wraps a COMM port (serial port), a mobile phone connected via Bluetooth or
		/// an IrDA interface.
		/// </remarks>
		/// <exception cref="ApplicationException">This property cannot be modified when the GsmDevice instance has been started.</exception>
		public ICommDriver CommDriver
		{
			get
			{
				// get the CommDriver of the GSM device
				return this.commDriver;
			}
			set
			{
				if (!this.isStarted)
				{
					// if there's a CommDriver assigned to this GsmDevice, stop it
					if (this.commDriver != null) this.commDriver.Stop();
					// set the CommDriver property
					this.commDriver = value;
				}
				else
				{
					// raise an exception
					string msg = "Cannot change the CommDriver property because the GsmDevice instance is already started.";
					throw new ApplicationException(msg);
				}
			}
		}

		/// <summary>
		/// Gets or sets an instance of a class that store and maintains SMS messages to/from a persistent storage.
		/// </summary>
		/// <remarks>
		/// The PersistenceProvider manages the storage and retrieveal of SMS messages to/from a persistent storage
		/// like databases, files, and so on. Using this property you can caching SMS messages for faster access 
		/// and avoid to retrieve again an already sent or received SMS message from the GSM device.
		/// </remarks>
		/// <exception cref="ApplicationException">This property cannot be modified when the GsmDevice instance has been started.</exception>
		public IPersistenceProvider PersistenceProvider
		{
			get
			{
				// get the persistence provider
				return this.persistenceProvider;
			}
			set
			{
				if (!this.isStarted)
					this.persistenceProvider = value;
				else
				{
					// raise an exception
					string msg = "Cannot change the PersistenceProvider property because the GsmDevice instance is already started.";
					throw new ApplicationException(msg);
				}
			}
		}

		/// <summary>
		/// Gets a value that indicates whether the GsmDevice instance has been started.
		/// </summary>
		public bool IsStarted
		{
			get
			{
				// returns a value that indicates whether the GsmDevice instance has been started
				return this.isStarted;
			}
		}
		
		/// <summary>
		/// Gets a value that indicates whether the GSM device is connected.
		/// </summary>
		public bool IsConnected
		{
			get
			{
				// returns a value that indicates whether the GSM device is connected
				return this.isConnected;
			}
		}
		
		/// <summary>
		/// Gets a value that indicates whether the GSM device supports the PDU mode.
		/// </summary>
		public bool SupportsPduMode
		{
			get
			{
				// returns a value that indicates whether the GSM device supports PDU mode
				return supportsPduMode;
			}
		}
		
		/// <summary>
		/// Gets or sets a value that indicates what storage is used to store SMS messages.
		/// </summary>
		/// <exception cref="ApplicationException">The value assigned must be a member of the MessageStorage enumeration.</exception>
		public MessageStorage MessageStorage
		{
			get
			{
				// get the storage of SMS messages
				return this.messageStorage;
			}
			set
			{
				// parse the value passed, if it's one of the member of the MessageStorage enum valid,
				// the message storage is set, otherwise an exception is raised
				switch (value)
				{
					case MessageStorage.Device:
					case MessageStorage.Sim:
					case MessageStorage.Unknown:
						// The value is stored, and sent to the device only while it is connected
						// and in PDU mode. Otherwise CheckDeviceStatus applies the stored value on
						// connect.
						this.messageStorage = value;
						if (this.isConnected && this.supportsPduMode)
						{
							if (!this.SetMessageStorage(this.messageStorage))
							{
								// if the device cannot support the message storage specified,
								// try to reset it to its default value
								if (this.messageStorage == MessageStorage.Device || this.messageStorage == MessageStorage.Unknown)
								{
									// If storage in the device or Unknown is rejected, the code
									// falls back once to SIM storage. A rejected SIM setting is
									// left as it is.
									if (this.isConnected) // the above operation may have disconnected the device
									{
										this.messageStorage = MessageStorage.Sim;
										this.SetMessageStorage(this.messageStorage);
									}
								}
							}
						}
						break;
					default:
						// raise an exception
						string msg = value + " is not a valid value for the MessageStorage property.";
						throw new ApplicationException(msg);
				}
			}
		}
		
		/// <summary>
		/// Gets or sets the maximum number of retries in case of failure of sending an SMS.
		/// </summary>
		/// <remarks>
		/// Due to occasionally missed ACK response or other failures regarding the connection
		/// between computer and the GSM device or the GSM network, sometimes the send SMS operation is
		/// not successful. This property defines how many times Gsmlink has to re-try sending an SMS message
		/// before to give up and raise the SendMessageFailed event to notify the unsuccesful operation.
		/// </remarks>
		public int SendMessageRetryCount
		{
			get
			{
				// get the amount of retries that gsmlib makes to send an SMS message in case of failures
				return this.sendMessageRetryCount;
			}
			set
			{
				// set the amount of retries that gsmlib makes to send an SMS message in case of failures
				if (value >= 0) this.sendMessageRetryCount = value;
			}
		}

		/// <summary>
		/// Gets or sets a value that indicates some GsmDevice's behavior.
		/// </summary>
		/// <exception cref="ApplicationException">This property cannot be modified when the GsmDevice instance has been started.</exception>
		public SyncOptions SyncOptions
		{
			get
			{
				// get a value that indicates some settings about GsmDevice
				return this.syncOptions;
			}
			set
			{
				if (!this.isStarted)
				{
					// set a value that indicates some settings about GsmDevice
					this.syncOptions = value;
				}
				else
				{
					// raise an exception
					string msg = "Cannot change the value of the SyncOptions property if the GsmDevice instance is already started.";
					throw new ApplicationException(msg);
				}
			}
		}

		/// <summary>
		/// Contains SMS messages that has been received.
		/// </summary>
        public SmsMessageCollection Inbox
        {
            get
            {
				return inbox;
            }
        }
        
		/// <summary>
		/// Contains SMS messages that has been queued by SendMessage method and not still sent.
		/// </summary>
        public SmsMessageCollection Outbox
        {
            get
            {
				return outbox;
            }
        }
        
		/// <summary>
		/// Contains SMS messages that has been sent successfully.
		/// </summary>
        public SmsMessageCollection Sent
        {
            get
            {
				return sent;
            }
        }

		#endregion

		#region Public methods

		/// <summary>
		/// Starts a GsmDevice instance.
		/// </summary>
		/// <exception cref="ApplicationException">The CommDriver property hasn't been set.</exception>
		public void Start()
		{
			// A second Start is a no-op and does not re-run the status check.
			if (isStarted) return;

			if (commDriver != null)
			{
				// start the COMM driver to communicate with the GSM device
				if (!commDriver.IsStarted) commDriver.Start();
				isStarted = true;
				// isStarted must already be true here, because CheckConnection and
				// SetMessageStorage do nothing while it is false.
				CheckDeviceStatus();
				// Async tasks start after the first status check, so the first connect
				// notification is raised synchronously from Start.
				StartAsyncTasks();
			} 
			else
			{
				// raise an exception
				string msg = "Cannot invoke the Start method on the GsmDevice instance because the CommDriver property is not set.";
				throw new ApplicationException(msg);
			}
		}
		
		private bool CheckConnection()
		{
			bool state = false;

			// check whether the gsmcomm object has been started
			if (isStarted && commDriver != null && commDriver.IsStarted)
			{
				// check whether the GSM device is connected and it's possible to communicate with it
				string result = commDriver.Transact(ATCommands.PING, ATCommands.END_TOKENS, TimeSpan.FromSeconds(2));
				// A reply of "OK" counts as connected. An empty reply means the device said
				// nothing within the timeout, so the second try is made only when some reply other
				// than OK came back.
				state = Regex.IsMatch(result, ATCommands.OK);
				// if there's no response, wait some time and re-try to get a response from the device
				if (!state && result != "")
				{
					Thread.Sleep(TimeSpan.FromSeconds(1));
					result = commDriver.Transact(ATCommands.PING, ATCommands.END_TOKENS, TimeSpan.FromSeconds(2));
					state = Regex.IsMatch(result, ATCommands.OK);
				}
			}
		
			return state;
		}
		
		private bool CheckPduModeSupport()
		{
			bool result = false;

			// check whether the GSM device supports PDU mode by invoking the AT+CMGF=0 command
			if (isConnected)
			{
				// set verbose error information
				bool isVerboseEnabled = false;
				bool isPduModeSet = false;
				string response = commDriver.Transact(ATCommands.V1, ATCommands.END_TOKENS, TimeSpan.FromSeconds(2));
				if (Regex.IsMatch(response, ATCommands.OK)) isVerboseEnabled = true;
				// disable echo
				commDriver.Transact(ATCommands.E0, ATCommands.END_TOKENS, TimeSpan.FromSeconds(2));
				// check whether the device can handle SMS messages in PDU mode
				response = commDriver.Transact(ATCommands.CMGF_0, ATCommands.END_TOKENS, TimeSpan.FromSeconds(2));
				if (Regex.IsMatch(response, ATCommands.OK)) isPduModeSet = true;
				if (isVerboseEnabled) // set the PduMode
				{
					// PDU support is reported only when both verbose result codes and AT+CMGF=0
					// are accepted. Echo is turned off so that replies do not include the echoed
					// command.
					if (isPduModeSet) result = true;
				}
			}
		
			return result;
		}

		private bool SetMessageStorage(MessageStorage storage)
		{
			bool result = false;

			if (isStarted && commDriver != null && commDriver.IsStarted)
			{
				// set the storage in GSM device for SMS messages
				string response = commDriver.Transact(ATCommands.CPMS(storage), ATCommands.END_TOKENS, TimeSpan.FromSeconds(5));
				if (Regex.IsMatch(response, ATCommands.OK)) result = true;
			}		
		
			return result;
		}

		/// <summary>
		/// Checks the status of the GSM device.
		/// </summary>
		public void CheckDeviceStatus()
		{
			// check whether the GemDevice is connected
			bool isConnected = this.CheckConnection();
			// check the battery level of the GSM device
			bool isCheckedBattery = false;
			// check the signal quality
			bool isCheckedSignal = false;

			// The connect work and the connect and disconnect events run only on a change of
			// state. Later calls only poll battery and signal.
			if (this.isConnected != isConnected)
			{
				this.isConnected = isConnected;
				// if the GSM device is connected
				if (this.isConnected)
				{
					// check whether the device supports PDU mode
					this.supportsPduMode = this.CheckPduModeSupport();
					// set the message storage
					this.MessageStorage = this.messageStorage;
					// get device information
					this.GetDeviceInfo();

					// if the devices supports PDU mode, check the battery level
					if (this.isConnected && this.supportsPduMode)
					{
						// The first readings after a connect are taken without events, so a
						// reconnect does not report a change against values from an older session.
						this.CheckBatteryLevel(false);
						isCheckedBattery = true;
						this.CheckSignalQuality(false);
						isCheckedSignal = true;
					}

					// notify the connection to the GSM device
					if ((this.syncOptions & SyncOptions.AutoNotify) == SyncOptions.AutoNotify)
						if (this.asyncTasksStarted) this.OnConnected(EventArgs.Empty); else this.RaiseEvent(this.EVENT_Connected, EventArgs.Empty);
				}
				else
				{
					// notify the disconnection from the GSM device
					if ((this.syncOptions & SyncOptions.AutoNotify) == SyncOptions.AutoNotify)
						if (this.asyncTasksStarted) this.OnDisconnected(EventArgs.Empty); else this.RaiseEvent(this.EVENT_Disconnected, EventArgs.Empty);
				}
			}

			if (!isCheckedBattery && this.isConnected && this.supportsPduMode) this.CheckBatteryLevel(true);
			if (!isCheckedSignal && this.isConnected && this.supportsPduMode) this.CheckSignalQuality(true);
		}

		/// <summary>
		/// Retrieves information about manufacturer, model and the serial number of the GSM device
		/// </summary>
		private void GetDeviceInfo()
		{
			if (this.isConnected && this.supportsPduMode)
			{
				// save the current device info
				string manufacturer = this.manufacturer;
				string model = this.model;
				string serialNumber = this.serialNumber;

				// get manufacturer, model and serial number
				string response = this.commDriver.Transact(ATCommands.CGMI, ATCommands.END_TOKENS, TimeSpan.FromSeconds(2));
				// set the new value of manufacturer only if response is ok
				if (Regex.IsMatch(response, ATCommands.OK)) this.manufacturer = Regex.Replace(response, @"(" + ATCommands.OK + @")\s*$|\s+", "");
				// The reply is stripped of all whitespace and of a trailing OK. For example, "Foo
				// Bar\r\nOK" becomes "FooBar".
				response = this.commDriver.Transact(ATCommands.CGMM, ATCommands.END_TOKENS, TimeSpan.FromSeconds(2));
				// set the new value of model only if response is ok
				if (Regex.IsMatch(response, ATCommands.OK)) this.model = Regex.Replace(response, @"(" + ATCommands.OK + @")\s*$|\s+", "");
				response = this.commDriver.Transact(ATCommands.CGSN, ATCommands.END_TOKENS, TimeSpan.FromSeconds(2));
				// set the new value of serial number only if response is ok
				if (Regex.IsMatch(response, ATCommands.OK)) this.serialNumber = Regex.Replace(response, @"(" + ATCommands.OK + @")\s*$|\s+", "");

				// raise the Swapped event if device info has been changed
				if (manufacturer != "" && manufacturer != this.manufacturer || 
					model != "" && model != this.model || 
					serialNumber != "" && serialNumber != this.serialNumber)
				{
					// notify the new device info
					if ((this.syncOptions & SyncOptions.AutoNotify) == SyncOptions.AutoNotify)
					{
						// Notify the change in device info
						SwappedEventArgs e = new SwappedEventArgs(this.manufacturer, this.model, this.serialNumber);
						if (this.asyncTasksStarted) this.OnSwapped(e); else this.RaiseEvent(this.EVENT_Swapped, e);
					}
				}
			}
		}

		/// <summary>
		/// Retrieves the current battery level of the GSM device.
		/// </summary>
		private void CheckBatteryLevel(bool raiseEvent)
		{
			if (this.isConnected && this.supportsPduMode)
			{
				// send the Battery Charge command to the GSM device
				// to get information on its state of charge

				string response = commDriver.Transact(ATCommands.CBC, ATCommands.END_TOKENS, TimeSpan.FromSeconds(2));

				if (Regex.IsMatch(response, ATCommands.OK))
				{
					// save the current battery level
					int oldBatteryLevel = this.batteryLevel;

					// get the battery level from the result string returned by GSM device
					string status = Regex.Replace(Regex.Match(response, @"\s\d,").Value, @"[\s|(" + ATCommands.OK + ")|,]", "");
					// check whether the device is powered by battery
					if (status == "0")
					{
						this.isUsingBattery = true;
						// get the current battery charge
						string batteryCharge = Regex.Match(response, @",\d+").Value.Replace(",", "");
						this.batteryLevel = Convert.ToInt32(batteryCharge);
					}
					else // the device is connected to the mains
					{
						this.isUsingBattery = false;
						// I suppose the battery is at 100% charge
						this.batteryLevel = 100;
					}

					// raise the BatteryLevelChanged event if the battery level has been changed
					// since the last check
					if (raiseEvent && this.batteryLevel != oldBatteryLevel && oldBatteryLevel != -1 && 
						(this.syncOptions & SyncOptions.AutoNotify) == SyncOptions.AutoNotify)
					{
						BatteryLevelChangedEventArgs e = new BatteryLevelChangedEventArgs(this.batteryLevel);
						if (this.asyncTasksStarted) this.OnBatteryLevelChanged(e); else this.RaiseEvent(this.EVENT_BatteryLevelChanged, e);
					}
				}
			}
		}
		
		/// <summary>
		/// Gets the current signal quality of the GSM device.
		/// </summary>
		private void CheckSignalQuality(bool raiseEvent)
		{
			if (this.isConnected && this.supportsPduMode)
			{
				// invoke the AT+CSQ command to get current signal quality
				string response = commDriver.Transact(ATCommands.CSQ, ATCommands.END_TOKENS, TimeSpan.FromSeconds(2));
												
				if (Regex.IsMatch(response, ATCommands.OK))
				{
					// save old Signal Quality
					int oldSignalQuality = this.signalQuality;
					
					// get the parameters from the response string of the device
					string sq = Regex.Replace(Regex.Match(response, @"\s\d+,").Value, @"[\s|(" + ATCommands.OK + ")|,]", "");
					int rssi = Convert.ToInt32(sq);
					
					// check whether the signal strength is available
					if (rssi == 99)
						this.signalQuality = 0;
					else
						// is assuming 0..31 being the range returned by the AT+CSQ
						// command
						this.signalQuality = (int) (((decimal)rssi+1) / 32 * 100);

					// raise the SignalQualityChanged event if the quality signal has been changed
					// since the last check
					if (raiseEvent && this.signalQuality != oldSignalQuality && oldSignalQuality != -1 && 
						(this.syncOptions & SyncOptions.AutoNotify) == SyncOptions.AutoNotify)
					{
						SignalQualityChangedEventArgs e = new SignalQualityChangedEventArgs(this.signalQuality);
						if (this.asyncTasksStarted) this.OnSignalQualityChanged(e); else this.RaiseEvent(this.EVENT_SignalQualityChanged, e);
					}
				}
			}
		}

		/// <summary>
		/// Starts some asynchronous tasks.
		/// </summary>
		private void StartAsyncTasks()
		{
			// if AutoNotify flag is set, create a thread that manage the Notify asynchronous task
			if ((this.syncOptions & SyncOptions.AutoNotify) == SyncOptions.AutoNotify)
			{
				// create the Notify thread
				this.notifyThread = new Thread(new ThreadStart(this.Notify));
				this.notifyThread.Name = "Notify";
				this.notifyThread.IsBackground = true;
				// clear the event queue
				this.notifyQueue.Clear();
				// create the event object to signal the notify thread
				this.notifySignal = new ManualResetEvent(false);
				// start the notify task
				this.notifyThread.Start();
			}
			// if AutoSendReceive flag is set, create a thread that manage the SendReceive asynchronous task
			if ((this.syncOptions & SyncOptions.AutoSendReceive) == SyncOptions.AutoSendReceive)
			{
				// create the SendReceive thread
				this.sendReceiveThread = new Thread(new ThreadStart(this.SendReceive));
				this.sendReceiveThread.Name = "SendReceive";
				this.sendReceiveThread.IsBackground = true;
				// create the event object to signal the SendReceive thread
				this.sendReceiveSignal = new ManualResetEvent(false);
				// start the SendReceive task
				this.sendReceiveThread.Start();
			}
			
			this.asyncTasksStarted = true;
		}

		/// <summary>
		/// Stops asynchronous tasks.
		/// </summary>
		private void StopAsyncTasks()
		{
			// abort the notify thread
			if (this.notifyThread != null) 
			{
				// Abort can land anywhere inside a loop iteration. The loops' catch blocks swallow
				// it, but a ThreadAbortException is rethrown at the end of the catch, so the
				// thread still ends.
				this.notifyThread.Abort();
				// Waits for the thread to end before its event is closed below.
				this.notifyThread.Join(5000);
				this.notifyThread = null;
			}

			// abort the send receive thread
			if (this.sendReceiveThread != null) 
			{
				this.sendReceiveThread.Abort();
				this.sendReceiveThread.Join(5000);
				this.sendReceiveThread = null;
			}
						
			// release the event object used to signal the notify thread
			if (this.notifySignal != null) this.notifySignal.Close();
			// release the event object used to signal the SendReceive thread
			if (this.sendReceiveSignal != null) this.sendReceiveSignal.Close();

			this.asyncTasksStarted = false;
		}

		/// <summary>
		/// Stops a GsmDevice instance.
		/// </summary>
		public void Stop()
		{
			if (this.isStarted)
			{
				// reset GSM device to a known and pre-defined state if it is still connected
				if (this.commDriver != null && this.commDriver.IsStarted)
				{
					// Echo is turned back on before the port stops, leaving the device in its
					// usual interactive state.
					commDriver.Transact(ATCommands.E1, ATCommands.END_TOKENS, TimeSpan.FromSeconds(2));
					// stop the COMM driver to communicate with the GSM device
					commDriver.Stop();
				}
				// stop asynchronous tasks
				this.StopAsyncTasks();
				// if the GSM device was connected notify the disconnection from the device
				if (isConnected && (this.syncOptions & SyncOptions.AutoNotify) == SyncOptions.AutoNotify)
					this.RaiseEvent(this.EVENT_Disconnected, EventArgs.Empty);
			
				isConnected = false;
				supportsPduMode = false;
				isStarted = false;
			}
		}
		
		/// <summary>
		/// Sends an SMS message to specified destination.
		/// </summary>
		/// <param name="message">An intance of SmsMessage class that represents an SMS message.</param>
		/// <returns>true if operation succeeds, otherwise false.</returns>
		/// <exception cref="ApplicationException">The instance is not started, or the message is null or its type is not MessageType.SmsSubmit.</exception>
		public bool SendMessage(SmsMessage message)
		{
			// With AutoSendReceive set, every overload without a queued argument only appends to
			// the outbox. The call then returns true before anything is sent, and the result
			// arrives through the SendMessageSucceeded or SendMessageFailed events.
			bool queued = (this.syncOptions & SyncOptions.AutoSendReceive) == SyncOptions.AutoSendReceive;
			return this.SendMessage(message, queued);
		}

		/// <summary>
		/// Sends an SMS message to specified destination.
		/// </summary>
		/// <param name="message">An intance of SmsMessage class that represents an SMS message.</param>
		/// <param name="queued">If true the message will be appended to the outbox and sending
		/// will be performed in background (asynchronously), otherwise the operation
		/// will be synchronous.</param>
		/// <returns>true if operation succeeds, otherwise false.</returns>
		/// <exception cref="ApplicationException">The instance is not started, or the message is null or its type is not MessageType.SmsSubmit.</exception>
		public bool SendMessage(SmsMessage message, bool queued)
		{
			bool result = false;

			if (this.isStarted)
			{
				// check whether the message to send is not null and is of the correct type
				if (message != null && message.Type == MessageType.SmsSubmit)
				{
					if (queued)
					{
						// append the message to the outbox collection
						this.outbox.Add(message);
						// signal the sendReceive thread to send the message in the outbox collection
						if (this.sendReceiveSignal != null) this.sendReceiveSignal.Set();
						result = true;
					}
					else
					{
						// get the PDU string of the message to send
						string pduString = message.GetPduString();
						// get the length of the SMSC information
						int smscLen = pduString.Length / 2 - 1;
						// invoke the AT+CMGS command to send the SMS message
						string[] command = {ATCommands.CMGS(smscLen), pduString + (char) 26};
						string[][] terminators = {ATCommands.END_TOKENS, ATCommands.END_TOKENS};
						string[] expected = {">", ATCommands.OK};
						string[] response;
						int retryCount = 0;
						do
						{
							// Each step waits up to one second and the whole exchange up to
							// twenty, because the network ACK for a submit can arrive well after
							// the prompt.
							string reply = this.commDriver.Transact(command, terminators, expected, out response, TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(20));
							// check whether the device acknowledged to correctly send the message
							if (Regex.IsMatch(reply, ATCommands.OK)) result = true;
							// if sending the message was not successful
							if (!result)
							{
								// no response from the device, give up
								if (reply == "") break;

								// check whether the device is still connected
								this.CheckDeviceStatus();

								// quit in case of max retry count, otherwise re-try
								if (retryCount == this.sendMessageRetryCount) break;
								if (retryCount < this.sendMessageRetryCount) retryCount++;
							}
						} while (!result && this.isConnected && this.supportsPduMode);
						
						// The message is not removed from the outbox here. SendUnsentMessages
						// reads outbox entry 0 through GetMessage and counts the loop only by the
						// number of attempts.
						if (result)
						{
							// set the status and the time of the message that has been sent
							message.SetMessageStatus(MessageStatus.Sent);
							// add the message to the sent items list
							this.sent.Insert(0, message);
							// if the AutoNotify is set, notify the sending success
							if ((this.syncOptions & SyncOptions.AutoNotify) == SyncOptions.AutoNotify) 
								this.OnSendMessageSucceeded(new SendMessageResultEventArgs(retryCount, message));
						}
						else
						{
							// if the sending is fail save the message to the outbox collection.
							if (retryCount < this.SendMessageRetryCount) 
								this.outbox.Add(message);
							// if the AutoNotify is set, notify the sending failure
							else if ((this.syncOptions & SyncOptions.AutoNotify) == SyncOptions.AutoNotify) 
								this.OnSendMessageFailed(new SendMessageResultEventArgs(retryCount, message));
						}
					}					
				}
				else
				{
					// raise an exception
					string msg = "Cannot send SMS message because ";
					if (message == null)
						msg += "the SmsMessage passed the SendMessage method is null.";
					else if (message.Type != MessageType.SmsSubmit)
						msg += "the Type property of the SmsMessage instance passed to the SendMessage method is not MessageType.SmsSubmit.";
					throw new ApplicationException(msg);
				}
			}
			else
			{
				// raise an exception
				string msg = "Cannot invoke the SendMessage method on the GsmDevice instance because the instance is not started.";
				throw new ApplicationException(msg);
			}

			return result;
		}

		/// <summary>
		/// Sends an SMS message to specified destination.
		/// </summary>
		/// <param name="phoneNumber">The destination phone number.</param>
		/// <param name="text">The text of the message to send.</param>
		/// <returns>true if operation succeeds, otherwise false.</returns>
		public bool SendMessage(string phoneNumber, string text)
		{
			bool queued = (this.syncOptions & SyncOptions.AutoSendReceive) == SyncOptions.AutoSendReceive;
			return this.SendMessage(phoneNumber, text, queued);
		}

		/// <summary>
		/// Sends an SMS message to specified destination.
		/// </summary>
		/// <param name="phoneNumber">The destination phone number.</param>
		/// <param name="text">The text of the message to send.</param>
		/// <param name="queued">If true the message will be appended to the outbox and sending
		/// will be performed in background (asynchronously), otherwise the operation
		/// will be synchronous.</param>
		/// <returns>true if operation succeeds, otherwise false.</returns>
		public bool SendMessage(string phoneNumber, string text, bool queued)
		{
			// create the SmsMessage object
			SmsMessage message = new SmsMessage(phoneNumber, text);
			// send the message
			return SendMessage(message, queued);
		}

		/// <summary>
		/// Sends a binary SMS message to specified destination.
		/// </summary>
		/// <param name="phoneNumber">The destination phone number.</param>
		/// <param name="data">An array of bytes containing the data to send.</param>
		/// <returns>true if operation succeeds, otherwise false.</returns>
		public bool SendMessage(string phoneNumber, byte[] data)
		{
			// send the message
			bool queued = (this.syncOptions & SyncOptions.AutoSendReceive) == SyncOptions.AutoSendReceive;
			return SendMessage(phoneNumber, data, queued);
		}

		/// <summary>
		/// Sends a binary SMS message to specified destination.
		/// </summary>
		/// <param name="phoneNumber">The destination phone number.</param>
		/// <param name="data">An array of bytes containing the data to send.</param>
		/// <param name="queued">If true the message will be appended to the outbox and sending
		/// will be performed in background (asynchronously), otherwise the operation
		/// will be synchronous.</param>
		/// <returns>true if operation succeeds, otherwise false.</returns>
		public bool SendMessage(string phoneNumber, byte[] data, bool queued)
		{
			// create the SmsMessage object
			SmsMessage message = new SmsMessage(phoneNumber, data);
			// send the message
			return SendMessage(message, queued);
		}

		/// <summary>
		/// Gets the SMS messages with the specified status.
		/// </summary>
		/// <param name="status">The status must be an item of the MessageStatus enumeration.</param>
		/// <returns>An array of SmsMessage representing the SMS messges requested.</returns>
		public SmsMessage[] GetMessages(MessageStatus status)
		{
			// local member fromCache set according to asynchronous flag
			bool fromCache = (this.syncOptions & SyncOptions.AutoSendReceive) == SyncOptions.AutoSendReceive;
			// call main method
			return this.GetMessages(status, fromCache);
		}
		
		/// <summary>
		/// Gets the SMS messages with the specified status.
		/// </summary>
		/// <param name="status">The status must be an item of the MessageStatus enumeration.</param>
		/// <param name="fromCache">If true the SMS messages are retrieved from local collection, otherwise the operation
		/// will be synchronous.</param>
		/// <returns>An array of SmsMessage representing the SMS messages requested.</returns>
		public SmsMessage[] GetMessages(MessageStatus status, bool fromCache)
		{
			// define an array of SmsMessage to store messages retrieved from device or from cache
			SmsMessage[] messages = new SmsMessage[0];

			// check whether local cache has to be parsed
			if (fromCache)
			{
				// When the device is not started, an empty array is returned instead of throwing.
				if (this.isStarted)
				{
					// create an ArrayList to store SMS messages in cache
					ArrayList arrayList = new ArrayList();

					// select collections according to message status
					if (status == MessageStatus.Unread || status == MessageStatus.Read || status == MessageStatus.All)
					{
						// add received messages to resulting collection
						lock (this.inbox.SyncRoot)
						{
							// A status of Unread, Read or All picks messages from the inbox.
							// Unsent and Sent come only from the outbox and sent lists.
							foreach (SmsMessage message in this.inbox)
								if ((status == MessageStatus.Unread && message.Status == MessageStatus.Unread) ||
									(status == MessageStatus.Read && message.Status == MessageStatus.Read) ||
									status == MessageStatus.All) arrayList.Add(message);
						}
					}

					if (status == MessageStatus.Unsent || status == MessageStatus.All)
					{
						// add outbox messages to resulting collection
						lock (this.outbox.SyncRoot)
						{
							foreach (SmsMessage message in this.outbox) arrayList.Add(message);
						}
					}

					if (status == MessageStatus.Sent || status == MessageStatus.All)
					{
						// add sent messages to resulting collection
						lock (this.sent.SyncRoot)
						{
							foreach (SmsMessage message in this.sent) arrayList.Add(message);
						}
					}

					// define the result array
					messages = new SmsMessage[arrayList.Count];
					// copy every item in the ArrayList to the result Array
					arrayList.CopyTo(messages, 0);
				}
			}
			else
			{
				// check whether the device supports PDU mode and it's connected
				if (this.isConnected && this.supportsPduMode)
				{
					// retrieve messages in PDU mode from GSM device
					string response = this.commDriver.Transact(ATCommands.CMGL(status), ATCommands.END_TOKENS, TimeSpan.FromSeconds(30));
					// check whether response contains something
					if (response != "")
					{
						// A message record is the header "index,status,...,length", then CRLF, the
						// hex PDU, and CRLF. Only records that have this complete shape are
						// counted, so a truncated final record is skipped.
						string pduPattern = ATCommands.CRLF + @"[\d|A-F|a-f]+" + ATCommands.CRLF;
						string headerPattern = @"\d+,\d+,.*,\d+";
						string recordPattern = headerPattern + pduPattern;
						// check the integrity of the response
						MatchCollection matches = Regex.Matches(response, recordPattern);
						if (matches.Count > 0)
						{
							// set the length of the message array
							messages = new SmsMessage[matches.Count];

							for (int i = 0; i < matches.Count; i++) 
							{
								// retrieve message info
								Match m = Regex.Match(matches[i].Value, headerPattern);
								// retrieve pdu string of the message
								Match p = Regex.Match(matches[i].Value, pduPattern);
	
								// get the part of the string containing index and status
								string info = m.Value;
								// get the part of the string containing the pdu
								string pduString = p.Value.Replace(ATCommands.CRLF, "");

								// parse remaining part returning the packet with index and status informations
								Match m1 = Regex.Match(info, @"^\d+");
								int index = Convert.ToInt32(m1.Value);
								Match m2 = Regex.Match(info, @",\d+");
								// The second number in the header is the storage status, and it is
								// cast directly to MessageStatus. This relies on the enum values
								// matching the device's numeric codes.
								int s = Convert.ToInt32(m2.Value.Replace(",", ""));
			
								// The PDU string is hex with the CRLF delimiters removed, and
								// SmsMessage parses it.
								messages[i] = new SmsMessage(pduString);
								messages[i].Index = index;
								messages[i].SetMessageStatus((MessageStatus) s);
							}
						}
					}
				}
				else
				{
					// raise an exception
					string msg = "Cannot invoke the GetMessages method on the GsmDevice instance because ";
					// Both checks are needed to choose the reason, because the guard above fails
					// on either one.
					if (!this.isConnected) msg += "the GSM device is not connected";
					if (this.isConnected && !this.supportsPduMode) msg += "the GSM device does not support PDU mode.";
					throw new ApplicationException(msg);
				}
			}

			return messages;
		}
		
		/// <summary>
		/// Get an SMS message in the specified position.
		/// </summary>
		/// <param name="index">The position of the message in the SIM memory.</param>
		/// <returns>SmsMessage that represents the SMS message requested or null.</returns>
		public SmsMessage GetMessage(int index)
		{
			SmsMessage result = null;

			// check whether the device supports PDU mode and it's connected
			if (this.isConnected && this.supportsPduMode)
			{
				// retrieve the message at the specified position in the GSM device SIM memory
				string response = this.commDriver.Transact(ATCommands.CMGR(index), ATCommands.END_TOKENS, TimeSpan.FromSeconds(30));
				// check whether response contains something
				if (response != "")
				{
					string p1 = @"\d+,.*,\d+";
					string p2 = ATCommands.CRLF + @"[\d|A-F|a-f]+" + ATCommands.CRLF;
					string p = p1 + p2;
					// check the integrity of the response and if the message has the length expected
					Match m = Regex.Match(response, p);
					if (m.Success)
					{
						// retrieve message info
						Match m1 = Regex.Match(m.Value, p1);
						// retrieve pdu string of the message
						Match m2 = Regex.Match(m.Value, p2);
	
						// get the part of the string containing info about the message
						string info = m1.Value;
						// get the part of the string containing the pdu
						string pduString = m2.Value.Replace(ATCommands.CRLF, "");
			
						// parse remaining part returning the packet with status information
						Match m3 = Regex.Match(info, @"^\d+");
						// In the AT+CMGR reply the header has no index, so the first number is the
						// status. The index comes from the caller instead.
						int s = Convert.ToInt32(m3.Value);
			
						result = new SmsMessage(pduString);
						result.Index = index;
						result.SetMessageStatus((MessageStatus) s);
					}
				}
			}
			else
			{
				// raise an exception
				string msg = "Cannot invoke the GetMessage method on the GsmDevice instance because ";
				if (!this.isConnected) msg += "the GSM device is not connected";
				if (this.isConnected && !this.supportsPduMode) msg += "the GSM device does not support PDU mode.";
				throw new ApplicationException(msg);
			}

			return result;
		}
		
		/// <summary>
		/// Deletes an SMS message from the specified position.
		/// </summary>
		/// <param name="index">The position of the message to delete in the SIM memory.</param>
		/// <param name="verify">Verify that message exists before try to delete it.</param>
		/// <returns>true if operation succeds, otherwise false.</returns>
		public bool DeleteMessage(int index, bool verify)
		{
			bool result = false;

			// check whether the device supports PDU mode and it's connected
			if (this.isConnected && this.supportsPduMode)
			{
				if (verify)
				{
					// retrieve the message at its position before try to delete it
					SmsMessage message = GetMessage(index);
					// if the message is not null, set the return value of verification to true.
					if (message != null) result = true;
				}
				// delete the message at the specified position in the GSM device SIM memory
				if (!verify || result)
				{
					string response = this.CommDriver.Transact(ATCommands.CMGD(index), ATCommands.END_TOKENS, TimeSpan.FromSeconds(5));
					result = Regex.IsMatch(response, ATCommands.OK);
				}
			}
			else
			{
				// raise an exception
				string msg = "Cannot invoke the DeleteMessage method on the GsmDevice instance because ";
				if (!this.isConnected) msg += "the GSM device is not connected";
				if (this.isConnected && !this.supportsPduMode) msg += "the GSM device does not support PDU mode.";
				throw new ApplicationException(msg);
			}

			return result;
		}

		private void SendReceive()
		{
			int messageCount = 1;
			int newMessageCount = 0;

			while (true)
			{
				try
				{
					// if in the last send/receive loop was out of wait at least 2 messages,
					// increase the messages send and receive count, otherwise this count 
					// is setted to 1
					if (newMessageCount > 1) messageCount = newMessageCount; else messageCount = 1;
					
					// send unsent messages
					this.SendUnsentMessages(messageCount);
					// check for new messages
					newMessageCount = this.GetNewMessages();
					
					// sleep for some time before to iterate the loop, until the event
					// is not signaled for some reasons. Even if the event is not signaled
					// for a second the send/receive operations are execute. This is a way to ensure the send/receive
					// operations in case of a non standard or special behavior of the device and its connection to computer
					if (this.outbox.Count == 0 || !this.isConnected || !this.supportsPduMode)
					{
						// Reset comes before the wait, so a Set from SendMessage or EnqueueEvent
						// that arrives during the loop body is dropped. The one-second timeout
						// bounds that loss to one more pass at most.
						this.sendReceiveSignal.Reset();
						this.sendReceiveSignal.WaitOne(TimeSpan.FromSeconds(1), true);
					}
				}
				catch (Exception ex)
				{
					// A failing pass waits as a quiet one does, so a device that keeps failing is
					// not polled without pause.
					if (!(ex is ThreadAbortException)) this.sendReceiveSignal.WaitOne(TimeSpan.FromSeconds(1), true);
				}
			}
		}

		private void SendUnsentMessages(int messageCount)
		{
			int count = 0;

			// check device status
			this.CheckDeviceStatus();
			// if there are unsent messages in the outbox collection, try to send some, 
			// in according with the messageCount.
			while (this.outbox.Count > 0 && count < messageCount && this.isConnected && this.supportsPduMode)
			{
				// get the first message in the outbox collection
				SmsMessage message = this.outbox.GetMessage(0);
				// if the message is not null
				if (message != null)
				{
					// send the message
					this.SendMessage(message, false);
					// count the number of messages sent in this send iteration
					count++;
				}
			}
		}

		private int GetNewMessages()
		{
			// new messages count
			int messageCount = 0;
			// messages obtained from the device
			SmsMessage[] messages = null;

			// check device status
			this.CheckDeviceStatus();
			// check whether the device is conencted and it supporst PDU mode
			if (this.isConnected && this.supportsPduMode)
			{
				// get unread messages from device
				messages = this.GetMessages(MessageStatus.Unread, false);
				// get unread messages count
				messageCount = messages.GetLength(0);
			}
			// insert the received messages only if the length is greater than zero
			if (messageCount > 0)
			{
				// insert the messages in the the inbox collection
				for (int i = 0; i < messageCount; i++)
				{
					// retrieved message
					SmsMessage message = messages[i];
					// insert the message in the inbox collection
					if (message != null) this.inbox.Insert(0, message);
				}

				// notify about new messages received
				if ((this.syncOptions & SyncOptions.AutoNotify) == SyncOptions.AutoNotify)
					this.OnMessageReceived(new MessageReceivedEventArgs(messages));

				// automatic deletion of received messages
				if ((syncOptions & SyncOptions.AutoDelete) == SyncOptions.AutoDelete)
				{
					// delete the messages just retrieved and stored in the inbox collection
					for (int i = 0; i < messageCount; i++)
					{
						// retrieved message
						SmsMessage message = messages[i];
						// delete the message at its position
						if (message != null && this.isConnected && this.supportsPduMode)
						{
							if (!this.DeleteMessage(message.Index, false))
							{
								// if the deletion operation fails, check the device status
								this.CheckDeviceStatus();
								// exit if the device is disconnected
								if (!this.isConnected || !this.supportsPduMode)
									break;
							}
						}
					}
				}
			}

			return messageCount;
		}

		#endregion

		#region Events

		private void EnqueueEvent(Delegate d, EventArgs e)
		{
			// Each entry is a pair of the delegate and its event args. The Queue is synchronized,
			// since it is filled by the device threads and drained by the Notify thread.
			this.notifyQueue.Enqueue(new object[2] {d, e});
			// signal the notify thread that there's an event to notify
			if (this.notifySignal != null) this.notifySignal.Set();
		}
		
		private void Notify()
		{
			while (true)
			{
				try
				{
					// Events are dispatched one at a time in the order they were queued.
					if (this.notifyQueue.Count > 0)
					{
						object[] eventToRaise = (object[]) this.notifyQueue.Dequeue();
						this.RaiseEvent((Delegate) eventToRaise[0], (EventArgs) eventToRaise[1]);
					}

					// sleep for some time until no new events raised
					if (this.notifyQueue.Count == 0)
					{
						this.notifySignal.Reset();
						// This waits with no timeout. The queue is looked at again after the Reset,
						// so an event queued between the Count check and the Reset is not left waiting.
						if (this.notifyQueue.Count == 0) this.notifySignal.WaitOne();
					}
				}
				catch
				{
				}
			}
		}

		private void RaiseEvent(Delegate d, EventArgs e)
		{
			// check whether at least one method has been subscribed to the event
			if (d != null)
			{
				Delegate[] invocationList = d.GetInvocationList();
				// Notify via synchronous method calls.

				foreach (Delegate item in invocationList)
				{
					try 
					{
						// determine if the subscriber is a Form or another object
						Control target = item.Target as Control;
						// A subscriber that is a Control owned by another thread is called through
						// Invoke, which blocks the raising thread until the UI thread runs the
						// handler. Other subscribers run on the thread that raised the event.
						if (target != null && target.InvokeRequired)
						{
							target.Invoke(item, new object[] {this, e});
						}
						else
						{
							item.DynamicInvoke(new object[] {this, e});
						}
					}
					catch 
					{ 
						// if a subscriber generates an exception, it is ignored.
					}
				}
			}
		}

		/// <summary>
		/// Occurs when the GSM device is turned on and GsmLib has been able to communicate with it.
		/// </summary>
		public event EventHandler Connected
		{
			add
			{
				// Subscription locks on this instance. Raising reads the field without a lock and
				// works on a snapshot of the invocation list.
				lock(this) {EVENT_Connected += value;}
			}
			remove
			{
				lock(this) {EVENT_Connected -= value;}
			}
		}
		
		/// <summary>
		/// Occurs when the GSM device is turned off and GsmLib hasn't been able to communicate more with it.
		/// </summary>
		public event EventHandler Disconnected
		{
			add
			{
				lock(this) {EVENT_Disconnected += value;}
			}
			remove
			{
				lock(this) {EVENT_Disconnected -= value;}
			}
		}

		/// <summary>
		/// Occurs when a change happens in the GSM device (replaces the connected GSM device at serial port).
		/// </summary>
		public event SwappedEventHandler Swapped
		{
			add
			{
				lock(this) {EVENT_Swapped += value;}
			}
			remove
			{
				lock(this) {EVENT_Swapped -= value;}
			}
		}

		/// <summary>
		/// Occurs when the battery level of the GSM device has been changed.
		/// </summary>
		public event BatteryLevelChangedEventHandler BatteryLevelChanged
		{
			add
			{
				lock(this) {EVENT_BatteryLevelChanged += value;}
			}
			remove
			{
				lock(this) {EVENT_BatteryLevelChanged -= value;}
			}
		}

		/// <summary>
		/// Occurs when the signal quality of the GSM device has been changed.
		/// </summary>
		public event SignalQualityChangedEventHandler SignalQualityChanged
		{
			add
			{
				lock(this) {EVENT_SignalQualityChanged += value;}
			}
			remove
			{
				lock(this) {EVENT_SignalQualityChanged -= value;}
			}
		}

		/// <summary>
		/// Occurs when new messages have been arrived.
		/// </summary>
		public event MessageReceivedEventHandler MessageReceived
		{
			add
			{
				lock(this) {EVENT_MessageReceived += value;}
			}
			remove
			{
				lock(this) {EVENT_MessageReceived -= value;}
			}
		}
		
		/// <summary>
		/// Occurs when sending message was successful.
		/// </summary>
		public event SendMessageResultEventHandler SendMessageSucceeded
		{
			add
			{
				lock(this) {EVENT_SendMessageSucceeded += value;}
			}
			remove
			{
				lock(this) {EVENT_SendMessageSucceeded -= value;}
			}
		}

		/// <summary>
		/// Occurs when sending message failed.
		/// </summary>
		public event SendMessageResultEventHandler SendMessageFailed
		{
			add
			{
				lock(this) {EVENT_SendMessageFailed += value;}
			}
			remove
			{
				lock(this) {EVENT_SendMessageFailed -= value;}
			}
		}

		/// <summary>
		/// Raises the Connected event.
		/// </summary>
		/// <param name="e">An instance of EventArgs class that contains no event data.</param>
		protected virtual void OnConnected(EventArgs e)
		{
			// Raise the Connected event.
			if (this.EVENT_Connected != null) this.EnqueueEvent(this.EVENT_Connected, e);
		}

		/// <summary>
		/// Raises the Disconnected event.
		/// </summary>
		/// <param name="e">An instance of EventArgs class that contains no event data.</param>
		protected virtual void OnDisconnected(EventArgs e)
		{
			// Raise the Disconnected event.
			if (this.EVENT_Disconnected != null) this.EnqueueEvent(this.EVENT_Disconnected, e);
		}

		/// <summary>
		/// Raises the Swapped event.
		/// </summary>
		/// <param name="e">An instance of SwappedEventArgs class that contains the device information.</param>
		protected virtual void OnSwapped(SwappedEventArgs e)
		{
			// Raise the Swapped event.
			if (this.EVENT_Swapped != null) this.EnqueueEvent(this.EVENT_Swapped, e);
		}
		
		/// <summary>
		/// Raises the BatteryLevelChanged event.
		/// </summary>
		/// <param name="e">An instance of BatteryLevelChangedEventArgs class that contains the new battery level.</param>
		protected virtual void OnBatteryLevelChanged(BatteryLevelChangedEventArgs e)
		{
			// Raise the BatteryLevelChanged event.
			if (this.EVENT_BatteryLevelChanged != null) this.EnqueueEvent(this.EVENT_BatteryLevelChanged, e);
		}
		
		/// <summary>
		/// Raises the SignalQualityChanged event.
		/// </summary>
		/// <param name="e">An instance of SignalQualityChangedEventArgs class that contains the new signal quality.</param>
		protected virtual void OnSignalQualityChanged(SignalQualityChangedEventArgs e)
		{
			// Raise the SignalQualityChanged event.
			if (this.EVENT_SignalQualityChanged != null) this.EnqueueEvent(this.EVENT_SignalQualityChanged, e);
		}

		/// <summary>
		/// Raises the MessageReceived event.
		/// </summary>
		/// <param name="e">An instance of MessageReceivedEventArgs class that contains the new messages.</param>
		protected virtual void OnMessageReceived(MessageReceivedEventArgs e)
		{
			// Raise the MessageReceived event.
			if (this.EVENT_MessageReceived != null) this.EnqueueEvent(this.EVENT_MessageReceived, e);
		}

		/// <summary>
		/// Raises the SendMessageSucceeded event.
		/// </summary>
		/// <param name="e">An instance of SendMessageResultEventArgs class that contains send message operation information.</param>
		protected virtual void OnSendMessageSucceeded(SendMessageResultEventArgs e)
		{
			// Raise the SendMessageSucceeded event.
			if (this.EVENT_SendMessageSucceeded != null) this.EnqueueEvent(this.EVENT_SendMessageSucceeded, e);
		}

		/// <summary>
		/// Raises the SendMessageFailed event.
		/// </summary>
		/// <param name="e">An instance of SendMessageResultEventArgs class that contains send message operation information.</param>
		protected virtual void OnSendMessageFailed(SendMessageResultEventArgs e)
		{
			// Raise the SendMessageFailed event.
			if (this.EVENT_SendMessageFailed != null) this.EnqueueEvent(this.EVENT_SendMessageFailed, e);
		}
		#endregion
	}
}
