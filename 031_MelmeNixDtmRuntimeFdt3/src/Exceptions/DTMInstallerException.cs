using System;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Exceptions
{
    /// <summary>Raised when the installer of a DTM setup package fails.</summary>
    [Serializable]
    public class DTMInstallerException : RuntimeFrameException
    {
        public DTMInstallerException(string message) : base(null, message) { }
        protected DTMInstallerException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
