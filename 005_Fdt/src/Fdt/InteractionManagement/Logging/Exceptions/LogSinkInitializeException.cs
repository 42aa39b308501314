/*
 * Exception for a log sink that cannot be initialized. The constructors only hand their message,
 * inner exception or serialized data on to InteractionManagerException.
 */
using System;
using System.Runtime.Serialization;

namespace Fdt.InteractionManagement.Logging.Exceptions
{
	/// <summary>
	/// A log sink cannot be initialized.
	/// </summary>
	[Serializable]
	public class LogSinkInitializeException : InteractionManagerException
	{
		public LogSinkInitializeException()
		{
		}

		public LogSinkInitializeException(string message)
			: base(message)
		{
		}

		public LogSinkInitializeException(string message, Exception inner)
			: base(message, inner)
		{
		}

		/// <summary>
		/// Used when the exception is deserialized.
		/// </summary>
		protected LogSinkInitializeException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}
}
