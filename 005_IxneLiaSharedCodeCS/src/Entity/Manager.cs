/*
 * Base class for feature managers. Initialize creates a TransWrapper and subscribes to its
 * connection-established event. The handler re-raises that event as this manager's own event, with
 * the server name copied across. Destroy drops the wrapper reference, and Start is an empty hook
 * for subclasses to override. The TransWrapper property stays null until Initialize has run, and
 * becomes null again after Destroy.
 */
using System;

using IxneLia.SharedCodeCS.WebService;

namespace IxneLia.SharedCodeCS.Entity
{
	/// <summary>
	/// Summary description for Manager.
	/// </summary>
	public class Manager
	{
		public Manager()
		{
		}
		/// <summary>
		/// Protected internal, so classes in the same assembly can read this field directly without
		/// going through the protected property.
		/// </summary>
		protected internal TransWrapper transWrapper;
		protected TransWrapper TransWrapper
		{
			get {return transWrapper;}
		}
		public class ConnectionToServerEstablishedArgs : EventArgs
		{
			public string serverFQDN = "";
		}

		public delegate void ConnectionToServerEstablishedHandler(object sender, ConnectionToServerEstablishedArgs e);
		public event ConnectionToServerEstablishedHandler ConnectionToServerEstablished;
		protected virtual void OnConnectionToServerEstablished(ConnectionToServerEstablishedArgs e)
		{
			// The event field is null while nobody is subscribed, so raising it without this check
			// would throw.
			if (ConnectionToServerEstablished != null)                 
				ConnectionToServerEstablished(this, e);
		}

		public virtual void Initialize()
		{
			transWrapper = new TransWrapper();
			transWrapper.ConnectionToServerEstablished += new TransWrapper.ConnectionToServerEstablishedHandler(this.transWrapper_ConnectionToServerEstablished);
		}
		/// <summary>
		/// Copies the wrapper's server name into this class's own argument type, so subscribers
		/// never depend on TransWrapper's argument class.
		/// </summary>
		public void transWrapper_ConnectionToServerEstablished(object sender, TransWrapper.ConnectionToServerEstablishedArgs e)
		{
			ConnectionToServerEstablishedArgs newConnectionStatus = new ConnectionToServerEstablishedArgs();
			newConnectionStatus.serverFQDN = e.serverFQDN;
			OnConnectionToServerEstablished(newConnectionStatus); 
		}
		public virtual void Destroy()
		{
			transWrapper = null;
		}
		public virtual void Start()
		{
		}

	}
}
