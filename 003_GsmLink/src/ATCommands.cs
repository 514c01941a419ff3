namespace GsmLink
{
	/// <summary>
	/// Zbiór znaków i komend AT dla modemów GSM
	/// </summary>
	internal sealed class ATCommands
	{
		/// <summary>
		/// Private constructor: the class only holds constants and static builders and is never
		/// instantiated.
		/// </summary>
		private ATCommands() {}

		#region Special Characters

		/// <summary>
		/// Znak powrotu karetki
		/// </summary>
		public const char CR = (char)13;

		/// <summary>
		/// Znak nowej linii
		/// </summary>
		public const char LF = (char)10;

		/// <summary>
		/// Znak CTRL-Z
		/// </summary>
		public const char CTRL_Z = (char)26;

		/// <summary>
		/// Sekwencja znaków CR LF
		/// </summary>
		public static readonly string CRLF = $"{CR}{LF}";

		#endregion

		#region End Tokens

		/// <summary>
		/// Token sukcesu
		/// </summary>
		public const string OK = "OK";

		/// <summary>
		/// Token błędu
		/// </summary>
		public const string ERROR = "ERROR";

		/// <summary>
		/// Token zachęty
		/// </summary>
		public const string PROMPT = ">";

		/// <summary>
		/// Tokeny końcowe
		/// </summary>
		public static readonly string[] END_TOKENS = { OK, ERROR, PROMPT };
		
		#endregion

		#region General Commands

		/// <summary>
		/// Sprawdza, czy modem jest gotów do pracy i synchronizuje prędkość transmisji.
		/// </summary>
		public static readonly string PING = $"AT{CR}";

		/// <summary>
		/// Włącza tekstowy (słowny) format odpowiedzi modemu.
		/// </summary>
		public static readonly string V1 = $"ATV1{CR}";

		/// <summary>
		/// Włącza tryb PDU
		/// </summary>
		public static readonly string CMGF_0 = $"AT+CMGF=0{CR}";

		/// <summary>
		/// Wyłącza echo poleceń
		/// </summary>
		public static readonly string E0 = $"ATE0{CR}";

		/// <summary>
		/// Włącza echo poleceń
		/// </summary>
		public static readonly string E1 = $"ATE1{CR}";

		/// <summary>
		/// Wyświetla informację o producencie modemu
		/// </summary>
		public static readonly string CGMI = $"AT+CGMI{CR}";

		/// <summary>
		/// Wyświetla informację o modelu modemu
		/// </summary>
		public static readonly string CGMM = $"AT+CGMM{CR}";

		/// <summary>
		/// Wyświetla informację o numerze seryjnym modemu
		/// </summary>
		public static readonly string CGSN = $"AT+CGSN{CR}";

		/// <summary>
		/// Wyświetla stan akumulatora
		/// </summary>
		public static readonly string CBC = $"AT+CBC{CR}";

		/// <summary>
		/// Wyświetla poziom sygnału
		/// </summary>
		public static readonly string CSQ = $"AT+CSQ{CR}";

		/// <summary>
		/// Ustawia pamięć dla operacji na wiadomościach
		/// </summary>
		/// <param name="storage">Storage type</param>
		public static string CPMS(MessageStorage storage)
		{
			// Any value outside the three listed cases falls through with "MT", so an unknown
			// storage selects the same memory as Both.
			string memory = "MT";
			switch(storage)
			{
				case MessageStorage.Both:
					memory = "MT";
					break;
				case MessageStorage.Device:
					memory = "ME";
					break;
				case MessageStorage.Sim:
					memory = "SM";
					break;
			}
			// The memory name is wrapped in double quotes; for example Sim yields AT+CPMS="SM"
			// followed by CR.
			return $"AT+CPMS=\"{memory}\"{CR}";
		}
		
		/// <summary>
		/// Wypisuje wiadomości o podanym statusie
		/// </summary>
		/// <param name="status">Status</param>
		public static string CMGL(MessageStatus status)
		{
			// The enum's numeric value is sent, not its name, so the MessageStatus values must
			// match the codes the modem expects.
			return $"AT+CMGL={(int)status}{CR}";
		}

		/// <summary>
		/// Wypisuje wiadomość znajdującą się na podanej pozycji
		/// </summary>
		/// <param name="index">indeks</param>
		public static string CMGR(int index)
		{
			// The index is written unchecked; zero or negative values reach the modem as given.
			return $"AT+CMGR={index}{CR}";
		}

		/// <summary>
		/// Kasuje wiadomość znajdującą się na podanej pozycji
		/// </summary>
		/// <param name="index">indeks</param>
		public static string CMGD(int index)
		{
			return $"AT+CMGD={index}{CR}";
		}

		/// <summary>
		/// Wysyła wiadomość
		/// </summary>
		/// <param name="length">Długość wiadomości</param>
		public static string CMGS(int length)
		{
			// Only the length is sent here; the message body and the CTRL_Z terminator must follow
			// after the PROMPT token comes back.
			return $"AT+CMGS={length}{CR}";
		}
		#endregion
	}
}
