using System;
using System.Text;

namespace GsmLink
{
	/// <summary>
	/// An SMS message in PDU form (3GPP TS 23.040): built from a number and a text or bytes to
	/// send as an SMS-SUBMIT, or decoded from a PDU read from a device.
	/// </summary>
	public class SmsMessage
	{
		/// <summary>
		/// GSM 7-bit default alphabet; the position of a character is its septet.
		/// </summary>
		private const string GSM_ALPHABET =
			"@£$¥èéùìòÇ\nØø\rÅåΔ_ΦΓΛΩΠΨΣΘΞ\u001bÆæßÉ !\"#¤%&'()*+,-./0123456789:;<=>?" +
			"¡ABCDEFGHIJKLMNOPQRSTUVWXYZÄÖÑÜ§¿abcdefghijklmnopqrstuvwxyzäöñüà";

		/// <summary>
		/// Characters of the extension table, written as ESC followed by the septet beside them.
		/// </summary>
		private const string GSM_EXTENSION = "\f\n^\u0014{(})\\/[<~=]>|@€e";

		private const byte DCS_7BIT = 0x00;
		private const byte DCS_8BIT = 0x04;

		private MessageType type = MessageType.SmsSubmit;
		private MessageStatus status = MessageStatus.Unsent;
		private int index = -1;
		private string phoneNumber = "";
		private string text = "";
		private byte[] data = null;
		private string pdu = null;

		/// <summary>
		/// A text message to send, in the GSM 7-bit default alphabet.
		/// </summary>
		public SmsMessage(string phoneNumber, string text)
		{
			this.phoneNumber = phoneNumber;
			this.text = text;
		}

		/// <summary>
		/// A binary message to send, as 8-bit data.
		/// </summary>
		public SmsMessage(string phoneNumber, byte[] data)
		{
			this.phoneNumber = phoneNumber;
			this.data = data;
			this.text = Encoding.GetEncoding(28591).GetString(data);
		}

		/// <summary>
		/// A message decoded from a PDU read from a device (SMSC field first).
		/// </summary>
		public SmsMessage(string pduString)
		{
			this.pdu = pduString;
			byte[] octets = FromHex(pduString);
			int pos = octets[0] + 1;
			byte first = octets[pos++];
			bool hasHeader = (first & 0x40) != 0;
			int validityFormat = 0;
			if ((first & 0x03) == 0)
			{
				this.type = MessageType.SmsDeliver;
				this.status = MessageStatus.Unread;
			}
			else
			{
				this.type = MessageType.SmsSubmit;
				validityFormat = (first >> 3) & 0x03;
				pos++; // message reference
			}
			this.phoneNumber = ReadAddress(octets, ref pos);
			pos++; // protocol identifier
			byte dcs = octets[pos++];
			if (this.type == MessageType.SmsDeliver)
				pos += 7; // service centre time stamp
			else if (validityFormat == 2)
				pos += 1;
			else if (validityFormat != 0)
				pos += 7;
			int length = octets[pos++];

			int alphabet = (dcs & 0xC0) == 0 ? (dcs >> 2) & 0x03 : (dcs & 0xF0) == 0xF0 ? (dcs >> 2) & 0x01 : 0;
			int headerOctets = hasHeader ? octets[pos] + 1 : 0;
			if (alphabet == 0)
			{
				int skip = (headerOctets * 8 + 6) / 7;
				this.text = Unpack(octets, pos, skip, length - skip);
			}
			else
			{
				this.data = new byte[length - headerOctets];
				Array.Copy(octets, pos + headerOctets, this.data, 0, this.data.Length);
				this.text = alphabet == 2
					? Encoding.BigEndianUnicode.GetString(this.data)
					: Encoding.GetEncoding(28591).GetString(this.data);
			}
		}

		/// <summary>
		/// SmsSubmit for a message to send, SmsDeliver for a received one.
		/// </summary>
		public MessageType Type
		{
			get { return this.type; }
		}

		/// <summary>
		/// Status of the message.
		/// </summary>
		public MessageStatus Status
		{
			get { return this.status; }
		}

		/// <summary>
		/// Position of the message in the device's memory; -1 when not stored there.
		/// </summary>
		public int Index
		{
			get { return this.index; }
			set { this.index = value; }
		}

		/// <summary>
		/// Receiver of a message to send, sender of a received one.
		/// </summary>
		public string PhoneNumber
		{
			get { return this.phoneNumber; }
		}

		/// <summary>
		/// Text of the message.
		/// </summary>
		public string Text
		{
			get { return this.text; }
		}

		/// <summary>
		/// Sets the status of the message.
		/// </summary>
		public void SetMessageStatus(MessageStatus status)
		{
			this.status = status;
		}

		/// <summary>
		/// The PDU to give AT+CMGS: an SMS-SUBMIT after an empty SMSC field ("00"), with a
		/// relative validity period. A received message returns the PDU it was read from.
		/// </summary>
		public string GetPduString()
		{
			if (this.type == MessageType.SmsDeliver) return this.pdu;

			StringBuilder sb = new StringBuilder();
			sb.Append("00");   // SMSC of the device
			sb.Append("11");   // SMS-SUBMIT, relative validity period
			sb.Append("00");   // message reference set by the device
			string number = this.phoneNumber.StartsWith("+") ? this.phoneNumber.Substring(1) : this.phoneNumber;
			sb.Append(number.Length.ToString("X2"));
			sb.Append(this.phoneNumber.StartsWith("+") ? "91" : "81");
			string digits = number.Length % 2 == 1 ? number + "F" : number;
			for (int i = 0; i < digits.Length; i += 2)
				sb.Append(digits[i + 1]).Append(digits[i]);
			sb.Append("00");   // protocol identifier
			if (this.data != null)
			{
				sb.Append(DCS_8BIT.ToString("X2")).Append("AA").Append(this.data.Length.ToString("X2"));
				sb.Append(ToHex(this.data));
			}
			else
			{
				byte[] septets = ToSeptets(this.text);
				sb.Append(DCS_7BIT.ToString("X2")).Append("AA").Append(septets.Length.ToString("X2"));
				sb.Append(ToHex(Pack(septets)));
			}
			return sb.ToString().ToUpper();
		}

		private static byte[] ToSeptets(string text)
		{
			System.Collections.ArrayList septets = new System.Collections.ArrayList();
			foreach (char c in text)
			{
				int i = GSM_ALPHABET.IndexOf(c);
				int e = GSM_EXTENSION.IndexOf(c);
				if (i >= 0 && c != '\u001b')
					septets.Add((byte) i);
				else if (e >= 0 && e % 2 == 0)
				{
					septets.Add((byte) 0x1B);
					septets.Add((byte) GSM_EXTENSION[e + 1]);
				}
				else
					septets.Add((byte) GSM_ALPHABET.IndexOf('?'));
			}
			return (byte[]) septets.ToArray(typeof(byte));
		}

		private static byte[] Pack(byte[] septets)
		{
			byte[] octets = new byte[(septets.Length * 7 + 7) / 8];
			for (int i = 0; i < septets.Length; i++)
			{
				int bit = i * 7, shift = bit % 8;
				octets[bit / 8] |= (byte) (septets[i] << shift);
				if (shift > 1) octets[bit / 8 + 1] |= (byte) (septets[i] >> (8 - shift));
			}
			return octets;
		}

		/// <summary>
		/// Reads count septets from the octets at start, after skip septets.
		/// </summary>
		private static string Unpack(byte[] octets, int start, int skip, int count)
		{
			StringBuilder sb = new StringBuilder();
			bool escape = false;
			for (int i = skip; i < skip + count; i++)
			{
				int bit = i * 7, b = start + bit / 8, shift = bit % 8;
				int v = octets[b] >> shift;
				if (shift > 1 && b + 1 < octets.Length) v |= octets[b + 1] << (8 - shift);
				v &= 0x7F;
				if (escape)
				{
					int e = GSM_EXTENSION.IndexOf((char) v, 1);
					while (e >= 0 && e % 2 == 0) e = GSM_EXTENSION.IndexOf((char) v, e + 1);
					sb.Append(e > 0 ? GSM_EXTENSION[e - 1] : ' ');
					escape = false;
				}
				else if (v == 0x1B)
					escape = true;
				else
					sb.Append(GSM_ALPHABET[v]);
			}
			return sb.ToString();
		}

		private static string ReadAddress(byte[] octets, ref int pos)
		{
			int digits = octets[pos++];
			int toa = octets[pos++];
			int length = (digits + 1) / 2;
			string address;
			if ((toa & 0x70) == 0x50)
				address = Unpack(octets, pos, 0, digits * 4 / 7);
			else
			{
				StringBuilder sb = new StringBuilder();
				for (int i = 0; i < length; i++)
					sb.Append((octets[pos + i] & 0x0F).ToString("X")).Append((octets[pos + i] >> 4).ToString("X"));
				address = sb.ToString().Substring(0, digits);
				if ((toa & 0x70) == 0x10) address = "+" + address;
			}
			pos += length;
			return address;
		}

		private static byte[] FromHex(string hex)
		{
			byte[] octets = new byte[hex.Length / 2];
			for (int i = 0; i < octets.Length; i++)
				octets[i] = Convert.ToByte(hex.Substring(i * 2, 2), 16);
			return octets;
		}

		private static string ToHex(byte[] octets)
		{
			return BitConverter.ToString(octets).Replace("-", "");
		}
	}
}
