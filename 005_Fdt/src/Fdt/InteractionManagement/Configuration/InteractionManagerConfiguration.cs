using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Runtime.Serialization;

namespace Fdt.InteractionManagement.Configuration
{
	/// <summary>Configuration for a specific InteractionManager instance.</summary>
	[DataContract]
	public sealed class InteractionManagerConfiguration
	{
		/// <summary>Initializes a new instance of the InteractionManagerConfiguration object.</summary>
		public InteractionManagerConfiguration()
		{
			// Each new instance defaults to a dedicated call thread per DTM and to no tracing, so
			// nothing reaches the log sinks until LogLevel is raised.
			InvocationThreadConfiguration = InvocationThreadConfiguration.OneThreadPerDtmObject;
			LogLevel = LogLevel.Disabled;
		}

		/// <summary>If OneThreadPerDtmObject each DTM will have a dedicated thread for calls.
		/// If DispatcherPerDtmObject each DTM will - if a dispatcher is available for the current thread - get its own dispatcher instead of being called on the
		/// calling thread.</summary>
		[DataMember]
		public InvocationThreadConfiguration InvocationThreadConfiguration { get; set; }

		/// <summary>Mask defining which tracing events will be transferred to the installed tracing sinks.</summary>
		[DataMember]
		public LogLevel LogLevel { get; set; }

		/// <summary>Log sinks that will be used for tracing.</summary>
		[DataMember]
		public ReadOnlyCollection<LogSinkInfo> LogSinks { get; private set; }

		/// <summary>
		/// Copies the given sequence into a fresh list, so later changes to the caller's collection
		/// do not reach LogSinks; a null argument throws from the List constructor.
		/// </summary>
		public void SetLogSinks(IEnumerable<LogSinkInfo> logSinks)
		{
			LogSinks = new List<LogSinkInfo>(logSinks).AsReadOnly();
		}
	}
}
