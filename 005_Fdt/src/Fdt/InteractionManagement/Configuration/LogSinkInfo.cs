using System.Runtime.Serialization;
using Fdt.Deployment;

namespace Fdt.InteractionManagement.Configuration
{
	/// <summary>Specification of the used log sink and its needed runtime dependencies.</summary>
	[DataContract]
	public class LogSinkInfo
	{
		/// <summary>The info object of the assembly which contains the log sink.</summary>
		[DataMember]
		public AssemblyInfo AssemblyInfo { get; set; }

		/// <summary>The fully qualified class name of the log sink implementation. Must implement the ILogSink interface.</summary>
		[DataMember]
		public string ClassName { get; set; }

		/// <summary>The configuration transferred to the log sink during initialization. The content depends on the specified log sink.</summary>
		[DataMember]
		public string Configuration { get; set; }
	}
}
