// Stand-in for the FDT 3 CLR extension: error of the CLR extension.
using System;
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Exceptions
{
    [Serializable]
    public class ClrExtensionException : FdtException
    {
        public ClrExtensionException(string message)
            : base(message)
        {
        }

        protected ClrExtensionException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
