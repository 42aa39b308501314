namespace JALREFEN.Classes
{
	using System;

	/// <summary>
	/// Immutable device variant made of name, info and order code, stored as given with no checks.
	/// </summary>
	public class QuaneVelDeviceVariant
	{
		/// <summary>
		/// Device variant name.
		/// </summary>
		protected String m_Name = "";

		/// <summary>
		/// Device variant info.
		/// </summary>
		protected String m_Info = "";

		/// <summary>
		/// Device variant ordercode.
		/// </summary>
		protected String m_OrderCode = "";

		/// <summary>
		/// QuaneVelDeviceVariant constructor.
		/// </summary>
		/// <param name="name">      name</param>
		/// <param name="info">      info</param>
		/// <param name="ordercode"> ordercode</param>
		public QuaneVelDeviceVariant(String name, String info, String ordercode)
		{
			// store arguments
			this.m_Name = name;
			// Info and order code may be null or empty; nothing here validates them.
			this.m_Info = info;
			this.m_OrderCode = ordercode;
		}

		/// <summary>
		/// Gets name.
		/// </summary>
		/// <value>
		/// The name.
		/// </value>
		public virtual String Name
		{
			get
			{
				return this.m_Name;
			}
		}

		/// <summary>
		/// Gets info.
		/// </summary>
		/// <value>
		/// The info.
		/// </value>
		public virtual String Info
		{
			get
			{
				return this.m_Info;
			}
		}

		/// <summary>
		/// Gets ordercode.
		/// </summary>
		/// <value>
		/// The ordercode.
		/// </value>
		public virtual String OrderCode
		{
			get
			{
				return this.m_OrderCode;
			}
		}
	} // class QuaneVelDeviceVariant

} // namespace JALREFEN.Classes
