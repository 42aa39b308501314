using System;
using System.Runtime.Serialization;

namespace Fdt.InteractionManagement.Logging.Exceptions
{
	/// <summary>
	/// A log sink does not write a kind of log entry.
	/// </summary>
	[Serializable]
	public class LogEntryNotSupportedException : InteractionManagerException
	{
		public LogEntryNotSupportedException()
		{
		}

		public LogEntryNotSupportedException(string message)
			: base(message)
		{
		}

		public LogEntryNotSupportedException(string message, Exception inner)
			: base(message, inner)
		{
		}

		protected LogEntryNotSupportedException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}
}
