using System;
using System.Runtime.Serialization;

namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    /// <summary>
    /// Something is wrong with the registration of an FDT 3 DTM (manifest missing or unreadable).
    /// (The same as the FDT 2 runtime's DtmRegistryException.)
    /// </summary>
    [Serializable]
    internal class DtmRegistryException : Exception
    {
        public DtmRegistryException(string message)
            : base(message)
        {
        }

        public DtmRegistryException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        protected DtmRegistryException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
