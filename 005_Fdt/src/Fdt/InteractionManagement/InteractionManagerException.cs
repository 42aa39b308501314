using System;
using System.Runtime.Serialization;

namespace Fdt.InteractionManagement
{
	/// <summary>Representation of a InteractionManager exception.</summary>
	[Serializable]
	public class InteractionManagerException : Exception
	{
		/// <inheritdoc />
		public InteractionManagerException()
		{
		}

		/// <inheritdoc />
		public InteractionManagerException(string message)
			: base(message)
		{
		}

		/// <inheritdoc />
		public InteractionManagerException(string message, Exception inner)
			: base(message, inner)
		{
		}

		/// <inheritdoc />
		protected InteractionManagerException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}
}
