using System;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace GsmLink.Comm
{
	/// <summary>
	/// Implementacja interfejsu IComm, która umożliwia
	/// komunikację z modemem GSM przy użyciu portu szeregowego
	/// </summary>
	public class SerialCommDriver : CommDriver
	{
		/// <summary>
		/// Port szeregowy, przez który odbywa się komunikacja
		/// </summary>
		private SerialPort serialPort = new SerialPort();

		/// <summary>
		/// Initializes a new instance of the SerialCommDriver class.
		/// </summary>
		public SerialCommDriver()
		{ }

		/// <summary>
		/// Konstruktor SerialCommDriver
		/// </summary>
		/// <param name="configFile">Plik konfiguracyjny</param>
		/// <param name="profileName">Nazwa profilu z pliku konfiguracyjnego</param>
		public SerialCommDriver ( string configFile, string profileName )
		{
			Configure ( configFile, profileName );
		}

		/// <summary>
		/// Destruktor sterownika.
		/// </summary>
		~SerialCommDriver()
		{
			try
			{
				// The finalizer may run on any thread; exceptions from Stop are swallowed so
				// finalization never throws.
				if ( isStarted )
					Stop();
			}
			catch
			{}
		}

		#region IComm Members

		/// <summary>
		/// Wczytuje ustawienia portu z pliku oraz profilu o zadanej nazwie
		/// </summary>
		/// <param name="configFile">Plik konfiguracyjny</param>
		/// <param name="profileName">Nazwa profilu w pliku konfiguracyjnym</param>
		public override void Configure ( string configFile, string profileName )
		{
			// Reconfiguring a port that is already open would desynchronize it from its settings,
			// so this is refused while started.
			if ( !isStarted )
			{
				// Wczytuje konfigurację z pliku
				isConfigured = false;
				// The base call fills Settings; it must come before the check below.
				base.Configure ( configFile, profileName );

				// Konfiguruje port szeregowy
				if ( Settings != null && Settings.Count > 0 )
					ConfigureSerialPort ();
				else 
					if ( profileName.ToUpper () == "DEFAULT" )
						serialPort.LoadDefaults ();
					else
						if ( profileName.ToUpper () == "COM1" )
						{
							serialPort.LoadDefaults ();
							serialPort.PortName = "COM1";
						}
						else
							if ( profileName.ToUpper () == "COM2" )
							{
								serialPort.LoadDefaults ();
								serialPort.PortName = "COM2";
							}
							else
								if ( profileName.ToUpper() == "COM3" )
								{
									serialPort.LoadDefaults ();
									serialPort.PortName = "COM3";
								}
								else
									if ( profileName.ToUpper() == "COM4" )
									{
										serialPort.LoadDefaults ();
										serialPort.PortName = "COM4";
									}
									else
									{
										// The flag stays false so that Start refuses to open an
										// unconfigured port.
										isConfigured = false;

										string msg = 
											"Cannot load configuration for the SerialCommDriver instance "
											+ "because configuration parameters are invalid.";

										throw new ApplicationException ( msg );
									}
				// Reached only when no branch above threw.
				isConfigured = true;
			}
			else
			{
				string msg = 
					"Cannot invoke the Configure method on the SerialCommDriver instance because "
					+ "it is already started.";

				throw new ApplicationException ( msg );
			}
		}

		/// <summary>
		/// Inicjalizuje komunikację z modemem
		/// </summary>
		public override void Start ()
		{
			if ( !isStarted )
			{
				// Start on a started driver is a no-op, while Stop on a stopped one throws; the
				// two are not symmetric.
				if ( isConfigured )
				{
					// Otwiera port szeregowy
					if ( ! serialPort.IsOpen )
						serialPort.Open ();

					// Dane są poprawne, sterownik uruchomiony
					isStarted = true;
				}
				else
				{
					string msg = 
						"Cannot invoke the Start method on the SerialCommDriver instance because "
						+ "it has not been configured yet.";

					throw new ApplicationException ( msg );
				}
			}
		}

		/// <summary>
		/// Zamyka komunikację z modemem.
		/// </summary>
		public override void Stop ()
		{
			if ( isStarted )
			{
				// Zamyka port szeregowy
				if ( serialPort.IsOpen )
					serialPort.Close ();

				// Zatrzymuje sterownik
				isStarted = false;
			}
			else
			{
				string msg = 
					"Cannot invoke the Stop method on the SerialCommDriver instance because "
					+ "it has not been started.";

				throw new ApplicationException ( msg );
			}
		}
		#endregion

		/// <summary>
		/// Ustawienie parametrów portu szeregowego zgodnie z konfiguracją
		/// </summary>
		private void ConfigureSerialPort ()
		{
			// Each missing setting falls back to a default; only portName is required.
			if ( !isStarted )
			{
				// PortName
				if ( Settings[ "portName" ] != null )
					serialPort.PortName = Settings[ "portName" ];
				else
				{
					string msg = "The \"portName\" setting is missing.";
					throw new ApplicationException ( msg );
				}

				// BaudRate
				if ( Settings[ "baudRate" ] != null )
					serialPort.BaudRate = Convert.ToInt32 ( Settings[ "baudRate" ] );
				else
					serialPort.BaudRate = 19200;

				// DataBits
				if ( Settings[ "dataBits" ] != null )
					serialPort.DataBits = ( DataBits ) Convert.ToInt32 ( Settings[ "dataBits" ] );
				else
					serialPort.DataBits = DataBits.Eight;

				// Parity
				if ( Settings[ "parity" ] != null )
				{
                    switch (Settings["parity"].ToUpper())
					{
						case "NONE": serialPort.Parity = Parity.None; break;
						case "ODD": serialPort.Parity = Parity.Odd; break;
						case "EVEN": serialPort.Parity = Parity.Even; break;
						case "MARK": serialPort.Parity = Parity.Mark; break;
						case "SPACE": serialPort.Parity = Parity.Space; break;
						default:
                            {
                                string msg = "'" + Settings["parity"] +
                                    "' is not a valid Parity value.";
                                throw new ApplicationException(msg);
                            }
					}
				}
				else
					serialPort.Parity = Parity.None;

				// StopBits
				if ( Settings[ "stopBits" ] != null )
				{
                    switch (Settings["stopBits"].ToUpper())
					{
						case "1": serialPort.StopBits = StopBits.One; break;
						// Stop-bit values are matched as literal text, so "1.0" or "one" is
						// rejected.
						case "1.5": serialPort.StopBits = StopBits.OnePointFive; break;
						case "2": serialPort.StopBits = StopBits.Two; break;
						default:
                            {
                                string msg = "'" + Settings["stopBits"] +
                                    "' is not a valid StopBits value.";
                                throw new ApplicationException(msg);
                            }
					}
				}
				else
					serialPort.StopBits = StopBits.One;

				// FlowControl
				if ( Settings[ "flowControl" ] != null )
				{
                    switch (Settings["flowControl"].ToUpper())
					{
						case "NONE": serialPort.FlowControl = FlowControl.None; break;
						case "XONXOFF": serialPort.FlowControl = FlowControl.XonXoff; break;
						case "CTSRTS": serialPort.FlowControl = FlowControl.CtsRts; break;
						case "CTSDTR": serialPort.FlowControl = FlowControl.CtsDtr; break;
						case "DSRRTS": serialPort.FlowControl = FlowControl.DsrRts; break;
						case "DSRDTR": serialPort.FlowControl = FlowControl.DsrDtr; break;
						default:
                            {
                                string msg = "'" + Settings["flowControl"] +
                                    "' is not a valid FlowControl value.";
                                throw new ApplicationException(msg);
                            }
					}
				}
				else
					serialPort.FlowControl = FlowControl.None;

				// InputBufferSize
				if ( Settings[ "inputBufferSize" ] != null )
					serialPort.InputBufferSize = Convert.ToInt32 ( Settings[ "inputBufferSize" ] );
				else
					serialPort.InputBufferSize = 1024;

				// OutputBufferSize
				if ( Settings[ "outputBufferSize" ] != null )
					serialPort.OutputBufferSize = Convert.ToInt32 ( Settings[ "outputBufferSize" ] );
				else
					serialPort.OutputBufferSize = 1024;

				// ReadTimeout
				if ( Settings[ "readTimeout" ] != null )
					serialPort.ReadTimeout = Convert.ToInt32 ( Settings[ "readTimeout" ] );
				else
					serialPort.ReadTimeout = 500;

				// WriteTimeout
				if ( Settings[ "writeTimeout" ] != null )
					serialPort.WriteTimeout = Convert.ToInt32 ( Settings[ "writeTimeout" ] );
				else
					serialPort.WriteTimeout = 500;
			}
			else
			{
				string msg = "Cannot configure serial port because the SerialCommDriver " + 
					"instance is already started.";
				throw new ApplicationException ( msg );
			}
		}
		#region Methods

		/// <summary>
		/// Wysyła komende do modemu.
		/// </summary>
		/// <param name="command">Polecenie do wysłania</param>
		public override bool SendCommand(string command)
		{
			bool sent = false;

			if ( isStarted )
			{
				// A null or empty command is not an error; it only returns false, which Transact
				// turns into an exception.
				if ( command != null && command.Length > 0 )
				{
					byte[] data = Encoding.ASCII.GetBytes(command);
					lock(serialPort)
					{
						// Clearing before writing drops any leftover unsolicited data, so
						// GetResponse sees only the reply to this command.
						serialPort.Clear ();
						sent = serialPort.Write(data);
					}
				}
			}
			else
			{
				string msg = "Cannot invoke the SendCommand method on the SerialCommDriver "
					+ "instance because it has not been started.";
				throw new ApplicationException ( msg );
			}

			return sent;
		}

		/// <summary>
		/// Pobiera odpowiedź modemu.
		/// </summary>
		/// <param name="endTokens">Token końcowy</param>
		/// <param name="timeout">Czas oczekiwania na odpowiedź modemu</param>
		/// <returns>zwrócone dane</returns>
		public override string GetResponse(string[] endTokens, TimeSpan timeout)
		{
			StringBuilder sb = new StringBuilder();

			string response = "";
			if (isStarted)
			{
				string tokens = "";
				// Tokeny da pętli while
				if (endTokens != null && endTokens.Length > 0)
				{
					StringBuilder sbTokens = new StringBuilder();
					sbTokens.Append("(");
					for (int i = 0; i < endTokens.Length; i++)
					{
						sbTokens.Append("(");
						sbTokens.Append(endTokens[i]);
						sbTokens.Append(")");
						if (i < endTokens.Length - 1)
							sbTokens.Append("|");
					}
					sbTokens.Append(")");
					tokens = sbTokens.ToString();
				}
				else
					tokens = ".";

				lock(serialPort)
				{

					// znaczniki czasu
					DateTime startTime = DateTime.Now;
					TimeSpan duration;
					// At least one read happens even with a zero timeout; the whole buffer is
					// rescanned after each read.
					do
					{
						byte[] data = serialPort.Read();
						// Read gives null when nothing arrived; the loop then waits on until the timeout.
						if (data != null)
							sb.Append(Encoding.ASCII.GetString(data));

						// Oblicza czas trwania pętli
						duration = DateTime.Now - startTime;

					} while (!Regex.IsMatch(sb.ToString(), tokens) && duration < timeout);
				}
				response = sb.ToString();
			}
			else
			{
				string msg = "Cannot invoke the GetResponse method on the SerialCommDriver "
					+ "instance because it has not been started.";
				throw new ApplicationException ( msg );
			}

			return response;
		}

		/// <summary>
		/// Metoda umożliwiająca komunikację z modemem. Metoda wysyła zawartość z parametru 
		/// 'command' do modemu oraz zwraca odpowiedź z modemu w postaci stringa.
		/// </summary>
		/// <param name="command">Polecenie do wysłania</param>
		/// <param name="endTokens">Tablica tokenów końcowych</param>
		/// <param name="timeout">Limit czasu na odpowiedź</param>
		/// <returns>Odpowiedź z modemu</returns>
		public override string Transact(string command, string[] endTokens, TimeSpan timeout)
		{
			// Wysyła komende
			string response = "";
			if ( isStarted )
			{
				bool sent = false;
				// Holding the lock over send and read keeps another thread from writing between a
				// command and its reply; the nested locks in the called methods re-enter on the
				// same thread.
				lock(serialPort)
				{
					sent = SendCommand(command);

					if ( sent )
						// Pobiera odpowiedź
						response = GetResponse(endTokens, timeout);
				}
				if ( !sent )
				{
					string msg = "An error occurred while sending the command.";
					throw new ApplicationException ( msg );
				}
			}
			else
			{
				string msg = "Cannot invoke the Transact method on the SerialCommDriver "
					+ "instance because it has not been started.";
				throw new ApplicationException ( msg );
			}

			return response;
		}

		/// <summary>
		/// Wykonuje kolejno polecenia, przerywając przy pierwszej odpowiedzi
		/// niezgodnej z odpowiednim tokenem sukcesu.
		/// </summary>
		/// <param name="commands">Tablica poleceń</param>
		/// <param name="endTokens">Tablica tablic tokenów końcowych</param>
		/// <param name="successTokens">Tablica success tokenów</param>
		/// <param name="responses">Tablica odpowiedzi</param>
		/// <param name="pauseTime">Czas między kolejnymi poleceniami</param>
		/// <param name="timeout">Limit czasu</param>
		/// <returns>Ostatnia otrzymana odpowiedź</returns>
		public override string Transact ( string[] commands, string[][] endTokens,
			string[] successTokens, out string[] responses, TimeSpan pauseTime,
			TimeSpan timeout )
		{
			string response = "";

			// The three arrays must have equal, non-zero length; null arrays throw before this
			// check.
			if ( commands.GetLength ( 0 ) > 0 && 
				commands.GetLength ( 0 ) == endTokens.GetLength ( 0 ) && 
				commands.GetLength ( 0 ) == successTokens.GetLength ( 0 ) )
			{
				lock(serialPort)
				{
					// Slots after a failed step stay null, and the failed step's reply is not
					// stored there; it is only returned.
					responses = new string[ commands.GetLength ( 0 ) ];
					// Samo wykonywanie transakcji
					for ( int i = 0; i < commands.GetLength ( 0 ); i++ )
					{
						response = Transact ( commands[ i ], endTokens[ i ], timeout );
						// successTokens[i] is a regex pattern matched anywhere in the reply, so
						// "OK" also matches inside longer text.
						if ( Regex.IsMatch ( response, successTokens[ i ] ) )
							responses[ i ] = response;
						else
						{
							// przerwij
							break;
						}

						// Pauza
						if ( pauseTime > TimeSpan.Zero )
							Thread.Sleep ( pauseTime );
					}
				}
			}
			else
			{
				string msg = "Cannot invoke Transact on the SerialCommDriver instance " + 
					"because some parameters are invalid.";
				throw new ApplicationException ( msg );
			}

			// Returns the last reply received, whether the run stopped on a failure or finished
			// all commands.
			return response;
		}
		#endregion
	}
}
