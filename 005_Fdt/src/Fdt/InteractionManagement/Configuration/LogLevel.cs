using System.Runtime.Serialization;

namespace Fdt.InteractionManagement.Configuration
{
	/// <summary>
	/// How much the interaction manager logs: nothing, the calls, or the calls with their arguments.
	/// </summary>
	[DataContract]
	public enum LogLevel
	{
		[EnumMember]
		Disabled,
		[EnumMember]
		Normal,
		[EnumMember]
		Full
	}
}
