namespace JALREFEN.Classes
{
	using System;

	/// <summary>
	/// Immutable dataset format description; FullySupported is false unless the constructor sets
	/// it.
	/// </summary>
	public class QuaneVelDatasetFormat
	{
		/// <summary>
		/// Dataset format fullysupported.
		/// </summary>
		protected Boolean m_FullySupported;

		/// <summary>
		/// Dataset format Id.
		/// </summary>
		protected String m_Id = "";

		/// <summary>
		/// Dataset format description.
		/// </summary>
		protected String m_Description = "";

		/// <summary>
		/// QuaneVelDatasetFormat constructor.
		/// </summary>
		/// <param name="id">              id</param>
		/// <param name="description">     description</param>
		/// <param name="fullysupported">  fullysupported</param>
		public QuaneVelDatasetFormat(String id, String description, Boolean fullysupported)
		{
			// store arguments
			this.m_Id = id;
			// Id and description are stored unchanged, so callers comparing ids must handle case
			// and null on their own.
			this.m_Description = description;
			this.m_FullySupported = fullysupported;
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

		/// <summary>
		/// Gets fullySupported.
		/// </summary>
		/// <value>
		/// true if fullySupported, false if not.
		/// </value>
		public virtual Boolean FullySupported
		{
			get
			{
				return this.m_FullySupported;
			}
		}
	} // class QuaneVelDatasetFormat

} // namespace JALREFEN.Classes
