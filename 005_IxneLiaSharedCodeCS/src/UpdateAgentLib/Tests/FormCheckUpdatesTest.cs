/*
 * Fixture setup starts the application once in test mode, with Word and server setup off, so that
 * its name is known. It then restores those flags, and teardown destroys the instance. Each test
 * shows FormCheckUpdates modally for a version and cluster URL. A timer on the same thread notes
 * the caption of the message box that the dialog opens and answers it. Version 1.0.1 gives Yes,
 * 1.0.2 gives No, and a port with no listener gives Abort.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using IxneLia.SharedCodeCS.UI.Tests;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService.Tests;
using NUnit.Framework;

namespace IxneLia.SharedCodeCS.UpdateAgentLib
{
	/// <summary>
	/// The update check asked for by hand, against the update server stand-in, which lists 1.0.1
	/// and 1.0.2 for IxneLiaApplicationSample.
	/// </summary>
	[TestFixture]
	public partial class FormCheckUpdatesTest : StandInServerTest
	{
		[TestFixtureSetUp]
		public override void PointConfigAtStandIn()
		{
			base.PointConfigAtStandIn();
			// The check asks for IxneLiaApplication.AppName: started in test mode, without Word or server.
			IxneLiaApplication.TestMode = true;
			// The flags are off only for this start and are reset to true afterwards.
			IxneLiaApplication.InitializeWord = IxneLiaApplication.InitializeTransWrapper = false;
			IxneLiaApplication.InitializeApplication(new SampleHostTest.Sample());
			IxneLiaApplication.TestMode = false;
			IxneLiaApplication.InitializeWord = IxneLiaApplication.InitializeTransWrapper = true;
		}

		[TestFixtureTearDown]
		public override void RemoveTempFolder()
		{
			IxneLiaApplication.IxneLiaApplicationInstance.Destroy();
			base.RemoveTempFolder();
		}

		string caption;

		/// <summary>Shows the dialog; the message box it ends with is noted and answered Yes (or closed).</summary>
		DialogResult Check(string version, string clusterUrl)
		{
			caption = null;
			Timer timer = new Timer();
			timer.Interval = 100;
			timer.Tick += delegate
			{
				// The dialog itself is skipped, so any other open form is the message box it
				// raised.
				foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => !(f is FormCheckUpdates)).ToList())
				{
					caption = f.Text;
					// Looks only at the form's direct controls; a form without a Yes button is
					// closed instead.
					Control yes = f.Controls.Cast<Control>().FirstOrDefault(c => c.Text == "Yes");
					if (yes != null) ((Button)yes).PerformClick(); else f.Close();
				}
			};
			timer.Start();
			try
			{
				// ShowDialog blocks, but its message loop keeps the WinForms timer ticking on this
				// thread.
				return new FormCheckUpdates().ShowDialog("IxneLiaApplicationSample", version, clusterUrl);
			}
			finally
			{
				// Disposing stops the timer so that it cannot act on forms in later tests.
				timer.Dispose();
			}
		}

		[Test, Timeout(30000)]
		public void UpdateFoundAndTaken()
		{
			Assert.AreEqual(DialogResult.Yes, Check("1.0.1", IxneLiaApplication.JezebelClusterURL));
			Assert.AreEqual("Update Available", caption);
		}

		[Test, Timeout(30000)]
		public void NoUpdate()
		{
			Assert.AreEqual(DialogResult.No, Check("1.0.2", IxneLiaApplication.JezebelClusterURL));
			Assert.AreEqual("Application is Up-to-Date", caption);
		}

		[Test, Timeout(30000)]
		public void ServerNotAnswering()
		{
			// Binding to port 0 takes a free port; stopping right after leaves nothing listening
			// there.
			TcpListener closed = new TcpListener(IPAddress.Loopback, 0);
			closed.Start();
			int port = ((IPEndPoint)closed.LocalEndpoint).Port;
			closed.Stop();
			Assert.AreEqual(DialogResult.Abort, Check("1.0.1", "http://127.0.0.1:" + port + "/cluster/"));
			Assert.AreEqual("Unexpected Error", caption);
		}
	}
}
