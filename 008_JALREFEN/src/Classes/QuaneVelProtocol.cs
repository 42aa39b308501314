namespace JALREFEN.Classes
{
	using System;

	/// <summary>
	/// Protocol identified by its id. Equality and hash ignore the name and compare the id without
	/// regard to case.
	/// </summary>
	public class QuaneVelProtocol
	{
		/// <summary>
		/// Protocol Id.
		/// </summary>
		protected String m_Id = "";

		/// <summary>
		/// Protocol name.
		/// </summary>
		protected String m_Name = "";

		/// <summary>
		/// QuaneVelProtocol constructor.
		/// </summary>
		/// <param name="id">   id</param>
		/// <param name="name"> name</param>
		public QuaneVelProtocol(String id, String name)
		{
			// store arguments
			this.m_Id = id;
			this.m_Name = name;
		}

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
		/// Serves as a hash function for this type.
		/// </summary>
		/// <returns>
		/// A hash code for the current Object.
		/// </returns>
		public override Int32 GetHashCode()
		{
			// Hashing the invariant lower-cased id keeps the hash consistent with Equals, so "ABC"
			// and "abc" hash alike. A null id hashes to 0.
			if (this.m_Id != null)
			{
				return this.m_Id.ToLower(System.Globalization.CultureInfo.InvariantCulture).GetHashCode();
			}
			return 0;
		}

		/// <summary>
		/// Determines whether the specified value is equal to the current Object.
		/// </summary>
		/// <param name="obj">
		/// The value to compare with the current Object.
		/// </param>
		/// <returns> true if the specified value is equal to the current Object; otherwise, false.</returns>
		public override Boolean Equals(Object obj)
		{
			// initialize to false
			Boolean rc = false;
			// check for null
			if (obj != null)
			{
				// cast obj to QuaneVelProtocol
				QuaneVelProtocol co = obj as QuaneVelProtocol;
				// check for null
				if (co != null)
				{
					// m_id can be null
					if (this.m_Id != null && co.Id != null)
					{
						// compare case insensitive
						rc = (this.m_Id.ToLower(System.Globalization.CultureInfo.InvariantCulture) == co.Id.ToLower(System.Globalization.CultureInfo.InvariantCulture));
					}
					else
					{
						// check if both are null
						// -> return true else false
						rc = ((this.m_Id == null) && (co.Id == null));
					}
				}
			}
			// Two protocols are equal when both ids are null, or both are non-null and match
			// without regard to case; a null id never equals a non-null one.
			return rc;
		}
	} // class QuaneVelProtocol

} // namespace JALREFEN.Classes
