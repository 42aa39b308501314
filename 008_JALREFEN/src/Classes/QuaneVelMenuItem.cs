namespace JALREFEN.Classes
{
	using System;
	using System.Drawing;
	using System.Reflection;
	using System.Threading;

	using JALREFEN.Enumerations;
	using JALREFEN.Interfaces;

	/// <summary>
	/// Menu entry handed to the host. Each instance gets a fresh upper-case GUID in braces as its
	/// id, and it can point at a parent item to form a menu tree.
	/// </summary>
	public class QuaneVelMenuItem : IDisposable, IQuaneVelDescriptor
	{
		#region fields

		/// <summary>
		/// Disposed flag.
		/// </summary>
		private Int32 m_Disposed = 0;

		// store parent
		protected QuaneVelMenuItem m_Parent;

		/// <summary>
		/// Menuitem caption.
		/// </summary>
		protected String m_Caption = "";

		/// <summary>
		/// Menuitem checked.
		/// </summary>
		protected Boolean m_Checked;

		/// <summary>
		/// Menuitem id.
		/// </summary>
		protected String m_Id = "";

		/// <summary>
		/// Menuitem enabled.
		/// </summary>
		protected Boolean m_Enabled = true;

		/// <summary>
		/// Menuitem icon.
		/// </summary>
		protected Icon m_Icon = null;

		/// <summary>
		/// Menuitem usertinterface type.
		/// </summary>
		protected QuaneVelEnumUserinterfaceType m_UiTyp;

		/// <summary>
		/// Menuitem usertinterface info.
		/// </summary>
		protected String m_UiTypInfo = "";

		/// <summary>
		/// Menuitem has ui.
		/// </summary>
		protected Boolean m_HasUi;

		#endregion fields

		#region constructors

		#region QuaneVelMenuItem constructor (1/4)

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelMenuItem"/> class.
		/// </summary>
		public QuaneVelMenuItem()
		{
			// Every constructor chains here, so the id is always set and unique per instance, for
			// example "{0F8C...}". The id has no setter and cannot be changed later.
			this.m_Id = "{" +
				Guid.NewGuid().ToString().ToUpper() +
				"}";
		}
		#endregion QuaneVelMenuItem constructor (1/4)

		#region QuaneVelMenuItem constructor (2/4)

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelMenuItem"/> class.
		/// </summary>
		/// <param name="hasui">   hasui</param>
		/// <param name="caption"> caption</param>
		public QuaneVelMenuItem(Boolean hasui, String caption) : this()
		{
			/// store arguments
			this.m_HasUi = hasui;
			this.m_Caption = caption;
		}
		#endregion QuaneVelMenuItem constructor (2/4)

		#region QuaneVelMenuItem constructor (3/4)

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelMenuItem"/> class.
		/// </summary>
		/// <param name="hasui">   hasui</param>
		/// <param name="caption"> caption</param>
		/// <param name="icon">    icon</param>
		public QuaneVelMenuItem(Boolean hasui, String caption, Icon icon) : this()
		{
			/// store arguments
			this.m_HasUi = hasui;
			this.m_Caption = caption;
			this.m_Icon = icon;
		}
		#endregion QuaneVelMenuItem constructor (3/4)

		#region QuaneVelMenuItem constructor (4/4)

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelMenuItem"/> class.
		/// </summary>
		/// <param name="hasui">      hasui</param>
		/// <param name="caption">    caption</param>
		/// <param name="check">      check</param>
		/// <param name="enabled">    enabled</param>
		/// <param name="icon">       icon</param>
		/// <param name="parent">     parent</param>
		/// <param name="uityp">      uityp</param>
		/// <param name="uitypinfo">  uitypinfo</param>
		public QuaneVelMenuItem(Boolean hasui, String caption, Boolean check, Boolean enabled, Icon icon, QuaneVelMenuItem parent, QuaneVelEnumUserinterfaceType uityp, String uitypinfo) : this()
		{
			// store arguments
			this.m_HasUi = hasui;
			this.m_Caption = caption;
			this.m_Icon = icon;
			this.m_Enabled = enabled;
			this.m_Checked = check;
			this.m_UiTyp = uityp;
			this.m_UiTypInfo = uitypinfo;
			// Only this overload sets the parent, enabled, checked and user-interface fields; the
			// other overloads leave enabled true, checked false and the parent null.
			this.m_Parent = parent;
		}
		#endregion QuaneVelMenuItem constructor (4/4)

		#region QuaneVelMenuItem destructor

		/// <summary>
		/// Finalizes an instance of the <see cref="QuaneVelMenuItem"/> class.
		/// </summary>
		~QuaneVelMenuItem()
		{
			// The finalizer runs only when Dispose was never called, because a successful Dispose
			// suppresses finalization.
			this.Dispose(false);
		}
		#endregion QuaneVelMenuItem destructor

		#region Dispose

		/// <summary>
		/// Performs application-defined tasks associated with freeing, releasing, or
		/// resetting unmanaged resources.
		/// </summary>
		public void Dispose()
		{
			// Interlocked.Exchange makes Dispose run its body at most once, even when several
			// threads call it at the same time.
			if (Interlocked.Exchange(ref this.m_Disposed, 1) == 0)
			{
				// Finalization is suppressed only when the virtual Dispose reports true, so an
				// override returning false keeps the finalizer armed.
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
			// Drops references only; the Icon is neither disposed nor cleared and stays owned by
			// the caller.
			this.m_Parent = null;
			this.m_UiTypInfo = null;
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

		#region Caption

		/// <summary>
		/// Gets or sets caption.
		/// </summary>
		/// <value>
		/// The caption.
		/// </value>
		public virtual String Caption
		{
			get
			{
				return this.m_Caption;
			}
			set
			{
				this.m_Caption = value;
			}
		}
		#endregion Caption

		#region Parent

		/// <summary>
		/// Gets or sets parent.
		/// </summary>
		/// <value>
		/// The parent.
		/// </value>
		public virtual QuaneVelMenuItem Parent
		{
			get
			{
				return this.m_Parent;
			}
			set
			{
				this.m_Parent = value;
			}
		}
		#endregion Parent

		#region Enabled

		/// <summary>
		/// Gets or sets enabled.
		/// </summary>
		/// <value>
		/// The enabled.
		/// </value>
		public virtual Boolean Enabled
		{
			get
			{
				return this.m_Enabled;
			}
			set
			{
				this.m_Enabled = value;
			}
		}
		#endregion Enabled

		#region Checked

		/// <summary>
		/// Gets or sets checked.
		/// </summary>
		/// <value>
		/// The checked.
		/// </value>
		public virtual Boolean Checked
		{
			get
			{
				return this.m_Checked;
			}
			set
			{
				this.m_Checked = value;
			}
		}
		#endregion Checked

		#region Icon

		/// <summary>
		/// Gets or sets icon.
		/// </summary>
		/// <value>
		/// The icon.
		/// </value>
		public virtual Icon Icon
		{
			get
			{
				return this.m_Icon;
			}
			set
			{
				this.m_Icon = value;
			}
		}
		#endregion Icon

		#region UiTypInfo

		/// <summary>
		/// Gets uiTypInfo.
		/// </summary>
		/// <value>
		/// The uiTypInfo.
		/// </value>
		public virtual String UiTypInfo
		{
			get
			{
				return this.m_UiTypInfo;
			}
		}
		#endregion UiTypInfo

		#region UiTyp

		/// <summary>
		/// Gets uiTyp.
		/// </summary>
		/// <value>
		/// The uiTyp.
		/// </value>
		public virtual QuaneVelEnumUserinterfaceType UiTyp
		{
			get
			{
				return this.m_UiTyp;
			}
		}
		#endregion UiTyp

		#region HasUi

		/// <summary>
		/// Gets hasUi.
		/// </summary>
		/// <value>true if hasUi, false if not.</value>
		public virtual Boolean HasUi
		{
			get
			{
				return this.m_HasUi;
			}
		}
		#endregion HasUi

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

		#region Version

		/// <summary>
		/// Gets version.
		/// </summary>
		/// <value>
		/// The version.
		/// </value>
		public virtual String Version
		{
			get
			{
				// Reports the version of the assembly that contains this class, not of the plug-in
				// that created the item.
				return Assembly.GetExecutingAssembly().GetName().Version.ToString();
			}
		}
		#endregion Version

		#region ObjectTyp

		/// <summary>
		/// Gets objectTyp.
		/// </summary>
		/// <value>
		/// The objectTyp.
		/// </value>
		public virtual QuaneVelEnumObjectTyp ObjectTyp
		{
			get
			{
				return QuaneVelEnumObjectTyp.ID_MENUITEM;
			}
		}
		#endregion ObjectTyp

		#endregion properties

	} // class QuaneVelMenuItem

} // namespace JALREFEN.Classes
