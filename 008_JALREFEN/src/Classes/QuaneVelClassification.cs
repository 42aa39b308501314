namespace JALREFEN.Classes
{
	using System;

	/// <summary>
	/// Wraps a single classification string, fixed at construction; a null argument makes the
	/// property return null.
	/// </summary>
	public class QuaneVelClassification
	{
		/// <summary>
		/// Device classification.
		/// </summary>
		protected String m_Classification = "";

		/// <summary>
		/// QuaneVelClassification constructor.
		/// </summary>
		/// <param name="classification"> classification</param>
		public QuaneVelClassification(String classification)
		{
			// store arguments
			this.m_Classification = classification;
		}

		/// <summary>
		/// Gets classification.
		/// </summary>
		/// <value>
		/// The classification.
		/// </value>
		public virtual String Classification
		{
			get
			{
				return this.m_Classification;
			}
		}
	}
} // namespace JALREFEN.Classes
