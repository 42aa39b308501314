namespace JALREFEN.Classes
{
	using System;

	using JALREFEN.Enumerations;

	/// <summary>
	/// Immutable description of one document: label, help text, file, url and an executable with
	/// its parameter. All values are fixed by the constructor and the properties only read them
	/// back.
	/// </summary>
	public class QuaneVelDocument
	{
		/// <summary>
		/// Document classification.
		/// </summary>
		protected QuaneVelEnumDocumentClassification m_Classification;

		/// <summary>
		/// Document language.
		/// </summary>
		protected Int64 m_LanguageId;

		/// <summary>
		/// Document label.
		/// </summary>
		protected String m_Label = "";

		/// <summary>
		/// Document help.
		/// </summary>
		protected String m_Help = "";

		/// <summary>
		/// Document filename.
		/// </summary>
		protected String m_File = "";

		/// <summary>
		/// Document url.
		/// </summary>
		protected String m_Url = "";

		/// <summary>
		/// Document exe filename.
		/// </summary>
		protected String m_Exe = "";

		/// <summary>
		/// Document exe filename parameter.
		/// </summary>
		protected String m_ExeParameter = "";

		/// <summary>
		/// QuaneVelDocument constructor.
		/// </summary>
		/// <param name="label">          label</param>
		/// <param name="help">           help</param>
		/// <param name="classification"> classification</param>
		/// <param name="languageid">     languageid</param>
		/// <param name="file">           file</param>
		/// <param name="url">            url</param>
		/// <param name="exe">            exe</param>
		/// <param name="exeparameter">   exeparameter</param>
		public QuaneVelDocument(String label, String help, QuaneVelEnumDocumentClassification classification, Int64 languageid, String file, String url, String exe, String exeparameter)
		{
			// store arguments
			this.m_Label = label;
			// Arguments are stored as given, so a null argument replaces the empty-string default
			// of its field and the matching property then returns null.
			this.m_Help = help;
			this.m_Classification = classification;
			this.m_LanguageId = languageid;
			this.m_File = file;
			this.m_Url = url;
			this.m_Exe = exe;
			this.m_ExeParameter = exeparameter;
		}

		/// <summary>
		/// Gets label.
		/// </summary>
		/// <value>
		/// The label.
		/// </value>
		public virtual String Label
		{
			get
			{
				return this.m_Label;
			}
		}

		/// <summary>
		/// Gets help.
		/// </summary>
		/// <value>
		/// The help.
		/// </value>
		public virtual String Help
		{
			get
			{
				return this.m_Help;
			}
		}

		/// <summary>
		/// Gets classification.
		/// </summary>
		/// <value>
		/// The classification.
		/// </value>
		public virtual QuaneVelEnumDocumentClassification Classification
		{
			get
			{
				return this.m_Classification;
			}
		}

		/// <summary>
		/// Gets languageId.
		/// </summary>
		/// <value>
		/// The languageId.
		/// </value>
		public virtual Int64 LanguageId
		{
			get
			{
				return this.m_LanguageId;
			}
		}

		/// <summary>
		/// Gets file.
		/// </summary>
		/// <value>
		/// The file.
		/// </value>
		public virtual String File
		{
			get
			{
				return this.m_File;
			}
		}

		/// <summary>
		/// Gets url.
		/// </summary>
		/// <value>
		/// The url.
		/// </value>
		public virtual String Url
		{
			get
			{
				return this.m_Url;
			}
		}

		/// <summary>
		/// Gets executable.
		/// </summary>
		/// <value>
		/// The executable.
		/// </value>
		public virtual String Exe
		{
			get
			{
				return this.m_Exe;
			}
		}

		/// <summary>
		/// Gets exeParameter.
		/// </summary>
		/// <value>
		/// The exeParameter.
		/// </value>
		public virtual String ExeParameter
		{
			get
			{
				return this.m_ExeParameter;
			}
		}
	} // class QuaneVelDocument

} // namespace JALREFEN.Classes
