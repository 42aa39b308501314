namespace JALREFEN.Classes
{
	using System;
	using System.Threading;

	using JALREFEN.Enumerations;
	using JALREFEN.Interfaces;

	/// <summary>
	/// Diagnosis state of one project node at a point in time. The state defaults to NOT_SUPPORTED
	/// and the timestamp to DateTime.MinValue.
	/// </summary>
	public class QuaneVelDiagnosisDataItem : IDisposable
	{
		#region fields

		/// <summary>
		/// Disposed flag.
		/// </summary>
		private Int32 m_Disposed = 0;

		/// <summary>
		/// Diagnosisdataitem projectnode.
		/// </summary>
		protected IQuaneVelProjectNode m_Node;

		/// <summary>
		/// Diagnosisdataitem state.
		/// </summary>
		protected QuaneVelEnumProjectNodeDiagnosisState m_State = QuaneVelEnumProjectNodeDiagnosisState.NOT_SUPPORTED;

		/// <summary>
		/// Diagnosisdataitem timestamp.
		/// </summary>
		protected DateTime m_TimeStamp = DateTime.MinValue;

		#endregion fields

		#region constructors

		#region QuaneVelDiagnosisDataItem constructor

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelDiagnosisDataItem"/> class.
		/// </summary>
		/// <param name="node">      node</param>
		/// <param name="state">     state</param>
		/// <param name="timestamp"> timestamp</param>
		public QuaneVelDiagnosisDataItem(IQuaneVelProjectNode node, QuaneVelEnumProjectNodeDiagnosisState state, DateTime timestamp)
		{
			// store arguments
			this.m_Node = node;
			// The timestamp is taken as given, with no conversion between local time and UTC.
			this.m_State = state;
			this.m_TimeStamp = timestamp;
		}

		#endregion QuaneVelDiagnosisDataItem constructor

		#region QuaneVelDiagnosisDataItem destructor

		/// <summary>
		/// Finalizes an instance of the
		/// <see cref="QuaneVelDiagnosisDataItem"/> class.
		/// </summary>
		~QuaneVelDiagnosisDataItem()
		{
			// Reached only if Dispose was never called; the same override then runs with disposing
			// false.
			this.Dispose(false);
		}

		#endregion QuaneVelDiagnosisDataItem destructor

		#region Dispose

		/// <summary>
		/// Performs application-defined tasks associated with freeing, releasing, or
		/// resetting unmanaged resources.
		/// </summary>
		public void Dispose()
		{
			// The exchange on the flag makes Dispose idempotent and thread-safe, so a second call
			// does nothing.
			if (Interlocked.Exchange(ref this.m_Disposed, 1) == 0)
			{
				if (this.Dispose(true))
				{
					GC.SuppressFinalize(this);
				}
			}
		}

		/// <summary>
		/// Disposes the object.
		/// </summary>
		/// <param name="disposing">
		/// Flags whether called from the Dispose method or not.
		/// </param>
		/// <returns>flag</returns>
		protected virtual Boolean Dispose(Boolean disposing)
		{
			// Releases the node reference only. After disposal Node returns null, while State and
			// TimeStamp keep their values.
			this.m_Node = null;
			return true;
		}
		#endregion Dispose

		#endregion constructors

		#region properties

		#region Disposed

		/// <summary>
		/// Gets disposed.
		/// </summary>
		/// <value>true if disposed, false if not.</value>
		public Boolean Disposed
		{
			get
			{
				return this.m_Disposed != 0;
			}
		}
		#endregion Disposed

		#region Node

		/// <summary>
		/// Gets node.
		/// </summary>
		/// <value>
		/// The node.
		/// </value>
		public virtual IQuaneVelProjectNode Node
		{
			get
			{
				return this.m_Node;
			}
		}
		#endregion Node

		#region State

		/// <summary>
		/// Gets state.
		/// </summary>
		/// <value>
		/// The state.
		/// </value>
		public virtual QuaneVelEnumProjectNodeDiagnosisState State
		{
			get
			{
				return this.m_State;
			}
		}
		#endregion State

		#region TimeStamp

		/// <summary>
		/// Gets timeStamp.
		/// </summary>
		/// <value>
		/// The timeStamp.
		/// </value>
		public virtual DateTime TimeStamp
		{
			get
			{
				return this.m_TimeStamp;
			}
		}
		#endregion TimeStamp

		#endregion properties

	} // class QuaneVelDiagnosisDataItem

} // namespace JALREFEN.Classes
