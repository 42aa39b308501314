namespace JALREFEN.Classes
{
	using System;
	using System.Threading;

	using JALREFEN.Enumerations;
	using JALREFEN.Interfaces;

	/// <summary>
	/// Log entry carrying an id, a timestamp, a source, an optional destination, a type and a
	/// description. Ids are new GUID strings unless the caller supplies one.
	/// </summary>
	public class QuaneVelLogDescriptor : IDisposable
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
		/// Event destination.
		/// </summary>
		protected IQuaneVelDescriptor m_Destination;

		/// <summary>
		/// Event typ.
		/// </summary>
		protected QuaneVelEnumLogTyp m_Typ;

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

		#region QuaneVelLogDescriptor constructor (1/4)

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelLogDescriptor"/> class.
		/// </summary>
		/// <param name="source">      source</param>
		/// <param name="typ">         typ</param>
		/// <param name="description"> description</param>
		public QuaneVelLogDescriptor(IQuaneVelDescriptor source, QuaneVelEnumLogTyp typ, String description)
		{
			// store arguments
			this.m_Id = Guid.NewGuid().ToString();
			// Local time from DateTime.Now, so entries created with the overloads that take a
			// timestamp may use a different kind of time.
			this.m_TimeStamp = DateTime.Now;
			this.m_Source = source;
			this.m_Description = description;
			this.m_Typ = typ;
		}
		#endregion QuaneVelLogDescriptor constructor (1/4)

		#region QuaneVelLogDescriptor constructor (2/4)

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelLogDescriptor"/> class.
		/// </summary>
		/// <param name="source">      source</param>
		/// <param name="destination"> destination</param>
		/// <param name="typ">         typ</param>
		/// <param name="description"> description</param>
		public QuaneVelLogDescriptor(IQuaneVelDescriptor source, IQuaneVelDescriptor destination, QuaneVelEnumLogTyp typ, String description)
		{
			// store arguments
			this.m_Id = Guid.NewGuid().ToString();
			this.m_TimeStamp = DateTime.Now;
			// The two-descriptor overload is the only generated-id overload that sets a
			// destination; the others leave it null.
			this.m_Source = source;
			this.m_Destination = destination;
			this.m_Description = description;
			this.m_Typ = typ;
		}
		#endregion QuaneVelLogDescriptor constructor (2/4)

		#region QuaneVelLogDescriptor constructor (3/4)

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelLogDescriptor"/> class.
		/// </summary>
		/// <param name="timestamp">   timestamp</param>
		/// <param name="source">      source</param>
		/// <param name="typ">         typ</param>
		/// <param name="description"> description</param>
		public QuaneVelLogDescriptor(DateTime timestamp, IQuaneVelDescriptor source, QuaneVelEnumLogTyp typ, String description)
		{
			// store arguments
			this.m_Id = Guid.NewGuid().ToString();
			this.m_TimeStamp = timestamp;
			this.m_Source = source;
			this.m_Description = description;
			this.m_Typ = typ;
		}
		#endregion QuaneVelLogDescriptor constructor (3/4)

		#region QuaneVelLogDescriptor constructor (4/4)

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelLogDescriptor"/> class.
		/// </summary>
		/// <param name="id">          id</param>
		/// <param name="timestamp">   timestamp</param>
		/// <param name="source">      source</param>
		/// <param name="destination"> destination</param>
		/// <param name="typ">         typ</param>
		/// <param name="description"> description</param>
		public QuaneVelLogDescriptor(String id, DateTime timestamp, IQuaneVelDescriptor source, IQuaneVelDescriptor destination, QuaneVelEnumLogTyp typ, String description)
		{
			// store arguments
			this.m_Id = id;
			// This overload takes the id unchecked, so duplicate or null ids are possible; it lets
			// an existing entry be rebuilt with its original identity.
			this.m_TimeStamp = timestamp;
			this.m_Source = source;
			this.m_Destination = destination;
			this.m_Typ = typ;
			this.m_Description = description;
		}

		#endregion QuaneVelLogDescriptor constructor (4/4)

		#region QuaneVelLogDescriptor destructor

		/// <summary>
		/// Finalizes an instance of the <see cref="QuaneVelLogDescriptor"/> class.
		/// </summary>
		~QuaneVelLogDescriptor()
		{
			// Reached only when Dispose was never called.
			this.Dispose(false);
		}

		#endregion QuaneVelLogDescriptor destructor

		#region Dispose

		/// <summary>
		/// Performs application-defined tasks associated with freeing, releasing, or
		/// resetting unmanaged resources.
		/// </summary>
		public void Dispose()
		{
			// At most one caller gets past the flag swap, so the cleanup below runs once.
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
			// After disposal Source, Destination and Description return null, while Id, TimeStamp
			// and Typ stay readable.
			this.m_Source = null;
			this.m_Description = null;
			this.m_Destination = null;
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

		#region Destination

		/// <summary>
		/// Gets destination.
		/// </summary>
		/// <value>
		/// The destination.
		/// </value>
		public virtual IQuaneVelDescriptor Destination
		{
			get
			{
				return this.m_Destination;
			}
		}
		#endregion Destination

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

		#region Typ

		/// <summary>
		/// Gets typ.
		/// </summary>
		/// <value>
		/// The typ.
		/// </value>
		public virtual QuaneVelEnumLogTyp Typ
		{
			get
			{
				return this.m_Typ;
			}
		}
		#endregion Typ

		#endregion properties

	} // class QuaneVelLogDescriptor

} // namespace JALREFEN.Classes
