/*
 * Defines exceptions of the FDT 1.2 runtime: two DTM exceptions that set their own HResult from
 * HRESULTS, and a surrogate exception raised without a sender. Each class chains its short
 * constructor to the full one and keeps a protected serialization constructor to match its
 * Serializable attribute.
 */
using System;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Exceptions
{
    /// <summary>The FDT 1.2 DTM refused to be deleted (PrepareToDelete).</summary>
    [Serializable]
    public class DTMDeleteException : DTMException
    {
        /// <summary>
        /// Passes a null inner exception to the four-argument constructor, so HResult is set on
        /// both paths.
        /// </summary>
        public DTMDeleteException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMDeleteException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMDeleteException; }
        /// <summary>
        /// Unlike the public constructors, this one does not assign HResult.
        /// </summary>
        protected DTMDeleteException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>The ActiveX user interface of an FDT 1.2 DTM could not be released.</summary>
    [Serializable]
    public class DTMActiveXDisposeException : DTMException
    {
        /// <summary>
        /// Chains with a null inner exception, so the HResult assignment below always runs.
        /// </summary>
        public DTMActiveXDisposeException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMActiveXDisposeException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMActiveXDisposeException; }
        protected DTMActiveXDisposeException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>The surrogate process that hosts FDT 1.2 DTMs could not be started or reached.</summary>
    [Serializable]
    public class Fdt1SurrogatException : RuntimeFrameException
    {
        /// <summary>
        /// Passes null as sender to the base; no HResult is assigned here, unlike the DTM
        /// exceptions.
        /// </summary>
        public Fdt1SurrogatException(string message) : base(null, message) { }
        /// <summary>
        /// Keeps the underlying start or connection failure as the inner exception.
        /// </summary>
        public Fdt1SurrogatException(string message, Exception innerException) : base(null, message, innerException) { }
        protected Fdt1SurrogatException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
