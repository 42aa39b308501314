using System;
using System.Runtime.Serialization;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    /// <summary>
    /// The exceptions that are thrown when something is wrong in the context of registration of a FDT DTM or a FDT Frame that is not already covered by other exceptions.
    /// </summary>
    [Serializable]
    internal class DtmRegistryException : Exception
    {
        /// <summary>
        /// The constructor creates a DtmRegistryException exception using the message.
        /// </summary>
        /// <param name="message">The description of the error.</param>
        public DtmRegistryException(string message) : base(message)
        {
        }

        /// <summary>
        /// The constructor creates a DtmRegistryException exception using the message and the last occured exception.
        /// </summary>
        /// <param name="message">The description of the error.</param>
        /// <param name="innerException">Last occured exception that lead to this issue.</param>
        public DtmRegistryException(string message, Exception innerException) : base(message, innerException)
        {
        }

        /// <summary>
        /// Deserialize.
        /// </summary>
        /// <param name="info">The info to set.</param>
        /// <param name="context">The store to deserialize from.</param>
        protected DtmRegistryException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
