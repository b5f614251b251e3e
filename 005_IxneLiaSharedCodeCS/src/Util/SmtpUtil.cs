/*
 * Sends a plain-text mail through one given SMTP server. The single-recipient overload wraps its
 * address in a one-element array and calls the array overload. That overload builds the message
 * with subject, sender, every recipient and the body, then sends it.
 */
using Quiksoft.EasyMail.SMTP;
using IxneLia.SharedCode2;

namespace IxneLia.SharedCodeCS.Util
{
	public class SmtpUtil
	{
		public static void SendMail(SMTPServer server,string subject,string body, string from , string recipient)
		{
			string[] recipients = new string[1];
			recipients[0] = recipient;
			SendMail(server,subject,body,from,recipients);
		}

		public static void SendMail(SMTPServer server,string subject,string body, string from , string [] recipients)
		{
			Log.logEvent("Sending email "+subject+" to "+recipients.ToString() );
			EmailMessage msg = new EmailMessage();
			msg.Subject = subject;
			msg.From.Email = from;
			foreach( string recipient in recipients)
			{
				msg.Recipients.Add(recipient);
			}
			msg.BodyParts.Add( body );

			// A new SMTP object is created on each call and holds only the given server.
			SMTP smtp = new SMTP();
			smtp.SMTPServers.Add( server );
			smtp.Send(msg);
		}

	}
}
