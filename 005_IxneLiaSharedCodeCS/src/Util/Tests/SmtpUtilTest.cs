/*
 * Runs SmtpUtil.SendMail on a second thread against a minimal SMTP listener on port 25 that this
 * thread serves, then checks the recipient, subject and body it received.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using IxneLia.SharedCodeCS.Util;
using NUnit.Framework;
using Quiksoft.EasyMail.SMTP;

namespace IxneLia.SharedCodeCS.Util.Tests
{
	[TestFixture]
	public class SmtpUtilTest
	{
		/// <summary>
		/// The mail is sent on another thread to an SMTP listener on this machine (port 25, the one
		/// the client uses), which this thread serves for one message, keeping what the client wrote.
		/// </summary>
		[Test, Timeout(20000)]
		public void SendMail()
		{
			Exception error = null;
			// An exception on the sender thread would not fail the test, so it is kept in error
			// and asserted after Join.
			Thread sender = new Thread(delegate()
			{
				try
				{
					SMTPServer server = new SMTPServer();
					server.Name = "127.0.0.1";
					SmtpUtil.SendMail(server, "Feedback", "The report printed twice.", "mtuser@example.invalid", "support@example.invalid");
				}
				catch (Exception e)
				{
					error = e;
				}
			});
			sender.IsBackground = true;
			StringBuilder received = new StringBuilder();
			// The listener is started before the sender, so the client cannot connect before
			// anything is listening.
			TcpListener listener = new TcpListener(IPAddress.Loopback, 25);
			listener.Start();
			try
			{
				sender.Start();
				using (TcpClient client = listener.AcceptTcpClient())
				{
					StreamReader reader = new StreamReader(client.GetStream());
					StreamWriter writer = new StreamWriter(client.GetStream());
					writer.AutoFlush = true;
					writer.Write("220 localhost\r\n");
					bool data = false;
					for (string line = reader.ReadLine(); line != null; line = reader.ReadLine())
					{
						received.Append(line).Append('\n');
						// Lines inside DATA get no reply until the lone "." that ends the message.
						if (data && line != ".") continue;
						// Example: "DATA" gets 354 and sets data; body lines are only recorded;
						// "." gets "250 queued" and clears data, because it does not start with
						// DATA.
						string reply = data ? "250 queued" : line.StartsWith("DATA") ? "354 go ahead" : line.StartsWith("QUIT") ? "221 bye" : "250 ok";
						data = line.StartsWith("DATA");
						writer.Write(reply + "\r\n");
						// After QUIT the loop ends, and the using block closes the connection.
						if (line.StartsWith("QUIT")) break;
					}
				}
				sender.Join();
			}
			finally
			{
				// Stopping the listener in finally frees port 25 even when the test fails.
				listener.Stop();
			}
			Assert.IsNull(error);
			StringAssert.Contains("RCPT TO:<support@example.invalid>", received.ToString());
			StringAssert.Contains("Subject: Feedback", received.ToString());
			StringAssert.Contains("The report printed twice.", received.ToString());
		}
	}
}
