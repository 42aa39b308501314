namespace JALREFEN.Classes
{
	using System;
	using System.Threading;

	using JALREFEN.Interfaces;

	/// <summary>
	/// Error entry with an id, a timestamp, a source and a description. It mirrors the log
	/// descriptor but has no type or destination.
	/// </summary>
	public class QuaneVelErrorDescriptor : IDisposable
	{
		#region fields

		/// <summary>
		/// Disposed flag.
		/// </summary>
		private Int32 m_Disposed = 0;

		/// <summary>
		/// Event source.
		/// </summary>
		protected IQuaneVelDescriptor m_Source;

		/// <summary>
		/// Event id.
		/// </summary>
		protected String m_Id = "";

		/// <summary>
		/// Event timestamp.
		/// </summary>
		protected DateTime m_TimeStamp = DateTime.MinValue;

		/// <summary>
		/// Event description.
		/// </summary>
		protected String m_Description = "";

		#endregion fields

		#region constructors

		#region QuaneVelErrorDescriptor constructor (1/3)

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelErrorDescriptor"/> class.
		/// </summary>
		/// <param name="source">      source</param>
		/// <param name="description"> description</param>
		public QuaneVelErrorDescriptor(IQuaneVelDescriptor source, String description)
		{
			// store arguments
			this.m_Id = Guid.NewGuid().ToString();
			// Local time; the other overloads let the caller supply the timestamp instead.
			this.m_TimeStamp = DateTime.Now;
			this.m_Source = source;
			this.m_Description = description;
		}
		#endregion QuaneVelErrorDescriptor constructor (1/3)

		#region QuaneVelErrorDescriptor constructor (2/3)

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelErrorDescriptor"/> class.
		/// </summary>
		/// <param name="timestamp">   timestamp</param>
		/// <param name="source">      source</param>
		/// <param name="description"> description</param>
		public QuaneVelErrorDescriptor(DateTime timestamp, IQuaneVelDescriptor source, String description)
		{
			// store arguments
			this.m_Id = Guid.NewGuid().ToString();
			this.m_TimeStamp = timestamp;
			this.m_Source = source;
			this.m_Description = description;
		}
		#endregion QuaneVelErrorDescriptor constructor (2/3)

		#region QuaneVelErrorDescriptor constructor (3/3)

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelErrorDescriptor"/> class.
		/// </summary>
		/// <param name="id">          id</param>
		/// <param name="timestamp">   timestamp</param>
		/// <param name="source">      source</param>
		/// <param name="description"> description</param>
		public QuaneVelErrorDescriptor(String id, DateTime timestamp, IQuaneVelDescriptor source, String description)
		{
			// store arguments
			this.m_Id = id;
			// Caller-supplied id, not checked for null or uniqueness.
			this.m_TimeStamp = timestamp;
			this.m_Source = source;
			this.m_Description = description;
		}

		#endregion QuaneVelErrorDescriptor constructor (3/3)

		#region QuaneVelErrorDescriptor destructor

		/// <summary>
		/// Finalizes an instance of the <see cref="QuaneVelErrorDescriptor"/> class.
		/// </summary>
		~QuaneVelErrorDescriptor()
		{
			// Runs only when Dispose was not called first.
			this.Dispose(false);
		}

		#endregion QuaneVelErrorDescriptor destructor

		#region Dispose

		/// <summary>
		/// Performs application-defined tasks associated with freeing, releasing, or
		/// resetting unmanaged resources.
		/// </summary>
		public void Dispose()
		{
			// The atomic flag swap makes repeated or concurrent Dispose calls no-ops.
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
			// After disposal Source and Description return null, while Id and TimeStamp stay
			// readable.
			this.m_Source = null;
			this.m_Description = null;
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

		#region Source

		/// <summary>
		/// Gets source.
		/// </summary>
		/// <value>
		/// The source.
		/// </value>
		public virtual IQuaneVelDescriptor Source
		{
			get
			{
				return this.m_Source;
			}
		}
		#endregion Source

		#region Id

		/// <summary>
		/// Gets id.
		/// </summary>
		/// <value>
		/// The id.
		/// </value>
		public virtual String Id
		{
			get
			{
				return this.m_Id;
			}
		}
		#endregion Id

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

		#region Description

		/// <summary>
		/// Gets description.
		/// </summary>
		/// <value>
		/// The description.
		/// </value>
		public virtual String Description
		{
			get
			{
				return this.m_Description;
			}
		}

		#endregion Description

		#endregion properties

	} // class QuaneVelErrorDescriptor

} // namespace JALREFEN.Classes
