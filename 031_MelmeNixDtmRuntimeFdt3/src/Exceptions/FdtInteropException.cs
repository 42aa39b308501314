using System;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Exceptions
{
    /// <summary>Raised when a part of another FDT version (a protocol assembly, a DTM) cannot be used.</summary>
    [Serializable]
    public class FdtInteropException : RuntimeFrameException
    {
        public FdtInteropException(object sender, string message) : base(sender, message) { }
        public FdtInteropException(object sender, string message, Exception innerException) : base(sender, message, innerException) { }
        protected FdtInteropException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
