// Stand-in for Quiksoft EasyMail .NET SMTP (commercial, not to be had here): the members 005 calls,
// handing the sending to System.Net.Mail.
using System.Collections.Generic;
using System.Net;
using System.Net.Mail;

namespace Quiksoft.EasyMail.SMTP
{
    public enum SMTPAuthMode
    {
        None,
        SMTPPassword
    }

    public static class License
    {
        public static string Key { get; set; }
    }

    public class SMTPServer
    {
        public string Name;
        public string Account;
        public string Password;
        public SMTPAuthMode AuthMode = SMTPAuthMode.None;
    }

    public class Address
    {
        public string Email;
    }

    public class EmailMessage
    {
        public string Subject;
        public Address From = new Address();
        public List<string> Recipients = new List<string>();
        public List<string> BodyParts = new List<string>();
    }

    public class SMTP
    {
        public List<SMTPServer> SMTPServers = new List<SMTPServer>();

        /// <summary>Sends through the first server that takes the message; throws the last server's error.</summary>
        public void Send(EmailMessage message)
        {
            SmtpException last = new SmtpException("No SMTP server given");
            foreach (SMTPServer server in SMTPServers)
            {
                using (MailMessage mail = new MailMessage())
                {
                    mail.From = new MailAddress(message.From.Email);
                    foreach (string recipient in message.Recipients)
                        mail.To.Add(recipient);
                    mail.Subject = message.Subject;
                    mail.Body = string.Join("\r\n", message.BodyParts.ToArray());
                    SmtpClient client = new SmtpClient(server.Name);
                    if (server.AuthMode == SMTPAuthMode.SMTPPassword)
                        client.Credentials = new NetworkCredential(server.Account, server.Password);
                    try
                    {
                        client.Send(mail);
                        return;
                    }
                    catch (SmtpException e)
                    {
                        last = e;
                    }
                }
            }
            throw last;
        }
    }
}
