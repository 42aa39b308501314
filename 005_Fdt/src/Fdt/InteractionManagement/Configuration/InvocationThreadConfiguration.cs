using System.Runtime.Serialization;

namespace Fdt.InteractionManagement.Configuration
{
	/// <summary>
	/// Which invocation thread delivers the callbacks and events of the loaded objects: one thread
	/// shared by all objects of an interaction manager, or one thread per loaded DTM object.
	/// </summary>
	[DataContract]
	public enum InvocationThreadConfiguration
	{
		[EnumMember]
		SharedThread,
		[EnumMember]
		OneThreadPerDtmObject
	}
}
