namespace QuaneVel
{
	/// <summary>
	/// Constants so the assembly attributes can reference them; version must stay four numeric
	/// parts.
	/// </summary>
	internal static class PWVersion
	{
		public const string CVERSION = "5.0.4.20";
		public const string CCOMPANY = "QuaneVel Consortium e.V.";
		public const string CPRODUCT = "QuaneVel 5.0";
		public const string CCOPYRIGHT = "Copyright © QuaneVel Consortium e.V.";
	}
}
