using System;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Exceptions
{
    /// <summary>Raised when the caller's environment does not implement an interface the runtime needs.</summary>
    [Serializable]
    public class EnvironmentNotImplementedException : RuntimeFrameException
    {
        public EnvironmentNotImplementedException(object sender, Type missingInterface, string message)
            : base(sender, message)
        {
            MissingInterface = missingInterface;
        }

        protected EnvironmentNotImplementedException(SerializationInfo info, StreamingContext context) : base(info, context) { }

        /// <summary>The interface the environment does not implement.</summary>
        public Type MissingInterface { get; private set; }
    }
}
