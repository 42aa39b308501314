using System;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Exceptions
{
    /// <summary>Raised when a DTM is to be released while clients still hold references to it.</summary>
    [Serializable]
    public class DTMStillInUseException : DTMException
    {
        public DTMStillInUseException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }

        public DTMStillInUseException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { }

        protected DTMStillInUseException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>Raised when the installer of a DTM setup package fails.</summary>
    [Serializable]
    public class DTMInstallerException : RuntimeFrameException
    {
        public DTMInstallerException(string message) : base(null, message) { }

        protected DTMInstallerException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>Raised when a part of another FDT version (a protocol assembly, a DTM) cannot be used.</summary>
    [Serializable]
    public class FdtInteropException : RuntimeFrameException
    {
        public FdtInteropException(object sender, string message) : base(sender, message) { }

        public FdtInteropException(object sender, string message, Exception innerException) : base(sender, message, innerException) { }

        protected FdtInteropException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}

namespace MelmeNix.Runtime
{
    /// <summary>Raised when the frame refuses to open the window of a DTM user interface.</summary>
    [Serializable]
    public class FrameRefuseOpenWindowException : Exceptions.RuntimeFrameException
    {
        public FrameRefuseOpenWindowException() : base(null, "The frame refused to open the window of the DTM user interface.") { }

        protected FrameRefuseOpenWindowException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
