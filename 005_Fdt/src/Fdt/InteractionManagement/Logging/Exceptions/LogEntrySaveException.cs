/*
 * Exception for a log sink that fails to write log entries, with the usual message,
 * inner-exception and serialization constructors.
 */
using System;
using System.Runtime.Serialization;

namespace Fdt.InteractionManagement.Logging.Exceptions
{
	/// <summary>
	/// A log sink failed to write log entries.
	/// </summary>
	[Serializable]
	public class LogEntrySaveException : InteractionManagerException
	{
		public LogEntrySaveException()
		{
		}

		public LogEntrySaveException(string message)
			: base(message)
		{
		}

		public LogEntrySaveException(string message, Exception inner)
			: base(message, inner)
		{
		}

		/// <summary>
		/// Used when the exception is deserialized.
		/// </summary>
		protected LogEntrySaveException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}
}
