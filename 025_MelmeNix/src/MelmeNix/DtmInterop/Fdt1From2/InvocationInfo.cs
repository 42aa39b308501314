namespace MelmeNix.DtmInterop.Fdt1From2
{
	/// <summary>
	/// Couples an invoke id with the connection it was issued on, so a later reply can be routed to
	/// that connection.
	/// </summary>
	internal class InvocationInfo
	{
		private string invokeId;

		private ConnectionFdt1 connection;

		/// <summary>
		/// Neither value is checked; null id or connection is stored as given, and both stay fixed
		/// after construction.
		/// </summary>
		public InvocationInfo(string invokeId, ConnectionFdt1 connection)
		{
			SetInvokeId(invokeId);
			SetConnection(connection);
		}

		/// <summary>
		/// Gets the the unique invocation id for the function that must be specified by the caller.
		/// </summary>
		/// <value>
		/// A uniquely generated Invocation Id.
		/// </value>
		public string InvokeId
		{
			get
			{
				return this.invokeId;
			}
		}
		private void SetInvokeId(string invokeId)
		{
			this.invokeId = invokeId;
		}

		/// <summary>
		/// Gets the <see cref="ConnectionFdt1"></see> object the invocation belongs to.
		/// </summary>
		/// <value>
		/// A <see cref="ConnectionFdt1" /> object.
		/// </value>
		public ConnectionFdt1 Connection
		{
			get
			{
				return this.connection;
			}
		}
		private void SetConnection(ConnectionFdt1 connection)
		{
			this.connection = connection;
		}
	}
}
