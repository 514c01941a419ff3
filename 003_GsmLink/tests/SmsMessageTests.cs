using GsmLink;
using Xunit;

namespace GsmLink.Tests
{
	public class SmsMessageTests
	{
		[Fact]
		public void TextMessageEncodesToKnownSubmitPdu()
		{
			SmsMessage message = new SmsMessage("+46708251358", "hellohello");

			Assert.Equal(MessageType.SmsSubmit, message.Type);
			Assert.Equal("0011000B916407281553F80000AA0AE8329BFD4697D9EC37", message.GetPduString());
		}

		[Fact]
		public void BinaryMessageEncodesAsEightBitDataForANationalNumber()
		{
			SmsMessage message = new SmsMessage("0123456", new byte[] { 0x01, 0x02, 0xFF });

			Assert.Equal("0011000781103254F60004AA030102FF", message.GetPduString());
		}

		[Fact]
		public void DeliverPduDecodesToSenderAndText()
		{
			SmsMessage message = new SmsMessage("07917283010010F5040BC87238880900F10000993092516195800AE8329BFD4697D9EC37");

			Assert.Equal(MessageType.SmsDeliver, message.Type);
			Assert.Equal(MessageStatus.Unread, message.Status);
			Assert.Equal("27838890001", message.PhoneNumber);
			Assert.Equal("hellohello", message.Text);
		}

		[Fact]
		public void ExtensionCharactersAndFullOctetsSurviveEncodeAndDecode()
		{
			string text = "Price {5} €, 8 chars";
			SmsMessage sent = new SmsMessage("+4912345", text);

			SmsMessage read = new SmsMessage(sent.GetPduString());

			Assert.Equal("+4912345", read.PhoneNumber);
			Assert.Equal(text, read.Text);
		}
	}
}
