/*
 * Defines the runtime's exceptions: RuntimeFrameException at the root, DTMException beneath it
 * adding the DTM id, and specific failures beneath those. Some of them carry extra data such as
 * component details, a DTM state, a lock owner or an FDT major version. Every constructor chain
 * ends in RuntimeFrameException's full constructor, which stores the sender and sets HResult.
 * Derived constructor bodies run afterwards and overwrite HResult, so the most derived assignment
 * stays. Types with extra string fields write them in GetObjectData and read them back in their
 * serialization constructor under the same keys.
 */
using System;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Exceptions
{
    /// <summary>
    /// Base of the runtime's exceptions; it remembers the object that raised it.
    /// </summary>
    [Serializable]
    public class RuntimeFrameException : Exception
    {
        /// <summary>
        /// NonSerialized and never written by GetObjectData, so an exception restored from
        /// serialized data has a null Sender whatever object raised it.
        /// </summary>
        [NonSerialized]
        private readonly object sender;

        /// <summary>
        /// Forwards a null inner exception, so InnerException is null for exceptions built this
        /// way.
        /// </summary>
        public RuntimeFrameException(object sender, string message)
            : this(sender, message, null)
        {
        }

        /// <summary>
        /// Every other constructor in the hierarchy ends here; message and inner exception go to
        /// Exception as passed.
        /// </summary>
        public RuntimeFrameException(object sender, string message, Exception innerException)
            : base(message, innerException)
        {
            // Stored as given without checks; DTMInstallerException and
            // FrameRefuseOpenWindowException pass null here.
            this.sender = sender;
            // Base code, set first. Derived constructor bodies run after this one and overwrite
            // it. Types whose constructors set nothing keep this value:
            // EngineeringDataReadException, DataCorruptionException, RuntimeEnvironmentException,
            // COMEnvironmentBrokenException, FdtVersionDisabledException and
            // InternalCancelException.
            HResult = HRESULTS.RuntimeFrameException;
        }

        /// <summary>
        /// Restores message, inner exception and HResult through Exception's own serialization
        /// constructor; the sender is not among the stored data.
        /// </summary>
        protected RuntimeFrameException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>The object that raised the exception (may be null).</summary>
        public object Sender
        {
            get { return sender; }
        }

        /// <summary>
        /// Returns the runtime exception that caused <paramref name="innerException"/>, or a new one with the given
        /// message that wraps it.
        /// </summary>
        public static RuntimeFrameException GetCausalException(object sender, string message, Exception innerException)
        {
            // Any subclass matches, so a DTMException or InternalCancelException thrown deeper
            // passes through as it is; a null innerException yields null here and falls through to
            // wrapping.
            var runtimeFrameException = innerException as RuntimeFrameException;
            if (runtimeFrameException != null)
            {
                // The sender and message given to this call are dropped in this case; the caller
                // gets the original object with its own sender, message and HResult.
                return runtimeFrameException;
            }

            // Example: passing an IOException gives a new RuntimeFrameException with the caller's
            // message and that IOException as InnerException; passing null gives one with no inner
            // exception.
            return new RuntimeFrameException(sender, message, innerException);
        }
    }

    /// <summary>Raised by or for a DTM; carries the DTM's id.</summary>
    [Serializable]
    public class DTMException : RuntimeFrameException
    {
        public DTMException(object sender, string dtmId, string message)
            : this(sender, dtmId, message, null)
        {
        }

        public DTMException(object sender, string dtmId, string message, Exception innerException)
            : base(sender, message, innerException)
        {
            // Not checked; a null or empty id is stored as given.
            DtmId = dtmId;
            // Overwrites the RuntimeFrameException code set by the base constructor; each DTM
            // subclass overwrites it once more in its own body.
            HResult = HRESULTS.DTMException;
        }

        protected DTMException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // The key must match the one GetObjectData writes below; GetString throws
            // SerializationException when the entry is absent.
            DtmId = info.GetString("DtmId");
        }

        public string DtmId { get; private set; }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The base call comes first so Exception's own data (message, inner exception,
            // HResult, stack trace) is written along with DtmId; DTM subclasses without extra
            // fields rely on this override alone.
            base.GetObjectData(info, context);
            info.AddValue("DtmId", DtmId);
        }
    }

    /// <summary>
    /// A COM component the runtime needs is not installed or registered correctly (it cannot be created, or it
    /// lacks an interface).
    /// </summary>
    [Serializable]
    public class COMEnvironmentBrokenException : RuntimeFrameException
    {
        /// <summary>
        /// Takes no inner exception, so InnerException is always null, and since nothing overwrites
        /// it HResult stays the RuntimeFrameException code.
        /// </summary>
        public COMEnvironmentBrokenException(object sender, string componentName, string message, string componentPath, string missingPart)
            : base(sender, message)
        {
            ComponentName = componentName;
            ComponentPath = componentPath;
            MissingPart = missingPart;
        }

        /// <summary>
        /// Each GetString call throws SerializationException if its key is missing, so the three
        /// key names here and in GetObjectData must stay identical.
        /// </summary>
        protected COMEnvironmentBrokenException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            ComponentName = info.GetString("ComponentName");
            ComponentPath = info.GetString("ComponentPath");
            MissingPart = info.GetString("MissingPart");
        }

        /// <summary>The component, e.g. "Fdt100 Component".</summary>
        public string ComponentName { get; private set; }

        /// <summary>Where the component was looked for (may be empty).</summary>
        public string ComponentPath { get; private set; }

        /// <summary>The interface (id) or the call that failed.</summary>
        public string MissingPart { get; private set; }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Base data first, then the three strings; any of them may be null, as the constructor
            // stores whatever it receives.
            base.GetObjectData(info, context);
            info.AddValue("ComponentName", ComponentName);
            info.AddValue("ComponentPath", ComponentPath);
            info.AddValue("MissingPart", MissingPart);
        }
    }

    /// <summary>
    /// Like the other DTM failures below, the three-argument constructor forwards a null inner
    /// exception, and the four-argument one sets this type's HResult in its body, after
    /// DTMException has set its own.
    /// </summary>
    [Serializable]
    public class DTMNotInstalledException : DTMException
    {
        public DTMNotInstalledException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        /// <summary>
        /// This assignment is the last of three along the chain: RuntimeFrameException's, then
        /// DTMException's, then this one, which is what callers see.
        /// </summary>
        public DTMNotInstalledException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMNotInstalledException; }
        /// <summary>
        /// Adds nothing to deserialization; DtmId comes back through DTMException's serialization
        /// constructor.
        /// </summary>
        protected DTMNotInstalledException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DTMStartException : DTMException
    {
        public DTMStartException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMStartException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMStartException; }
        protected DTMStartException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DTMOnlineRequestException : DTMException
    {
        public DTMOnlineRequestException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMOnlineRequestException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMOnlineRequestException; }
        protected DTMOnlineRequestException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DTMOfflineRequestException : DTMException
    {
        public DTMOfflineRequestException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMOfflineRequestException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMOfflineRequestException; }
        protected DTMOfflineRequestException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DTMUploadParameterException : DTMException
    {
        public DTMUploadParameterException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMUploadParameterException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMUploadParameterException; }
        protected DTMUploadParameterException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DTMDownloadParameterException : DTMException
    {
        public DTMDownloadParameterException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMDownloadParameterException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMDownloadParameterException; }
        protected DTMDownloadParameterException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DTMDisposeException : DTMException
    {
        public DTMDisposeException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMDisposeException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMDisposeException; }
        protected DTMDisposeException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DTMFunctionNotSupportedException : DTMException
    {
        public DTMFunctionNotSupportedException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMFunctionNotSupportedException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMFunctionNotSupportedException; }
        protected DTMFunctionNotSupportedException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DTMScanRequestException : DTMException
    {
        public DTMScanRequestException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMScanRequestException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMScanRequestException; }
        protected DTMScanRequestException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DTMDataListReadException : DTMException
    {
        public DTMDataListReadException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMDataListReadException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMDataListReadException; }
        protected DTMDataListReadException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DTMDataReadException : DTMException
    {
        public DTMDataReadException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMDataReadException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMDataReadException; }
        protected DTMDataReadException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DTMDataWriteException : DTMException
    {
        public DTMDataWriteException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMDataWriteException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.DTMDataWriteException; }
        protected DTMDataWriteException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>The DTM is not in a state that allows the request.</summary>
    [Serializable]
    public class InvalidDTMStateException : DTMException
    {
        /// <summary>
        /// Takes no inner exception, so InnerException is null; the state is stored after the base
        /// chain has set DtmId and the DTMException code.
        /// </summary>
        public InvalidDTMStateException(object sender, string dtmId, DTMStateEnum dtmState, string message)
            : base(sender, dtmId, message)
        {
            DtmState = dtmState;
            // Replaces the DTMException code so callers can tell a state refusal from other DTM
            // failures.
            HResult = HRESULTS.InvalidDTMStateException;
        }

        protected InvalidDTMStateException(SerializationInfo info, StreamingContext context) : base(info, context) { }

        public DTMStateEnum DtmState { get; private set; }

        /// <summary>True when the state is the cause of the failure (not a consequence of another one).</summary>
        public bool IsCausalProblem { get; set; }
    }

    /// <summary>
    /// Derives from RuntimeFrameException directly, so it carries no DTM id; the same holds for the
    /// data access, database adapter, engineering data and environment types below.
    /// </summary>
    [Serializable]
    public class InvalidXMLException : RuntimeFrameException
    {
        public InvalidXMLException(object sender, string message) : this(sender, message, null) { }
        public InvalidXMLException(object sender, string message, Exception innerException) : base(sender, message, innerException) { HResult = HRESULTS.InvalidXMLException; }
        protected InvalidXMLException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class InvalidDataAccessModeException : RuntimeFrameException
    {
        public InvalidDataAccessModeException(object sender, string message) : this(sender, message, null) { }
        public InvalidDataAccessModeException(object sender, string message, Exception innerException) : base(sender, message, innerException) { HResult = HRESULTS.InvalidDataAccessModeException; }
        protected InvalidDataAccessModeException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>Base of the topology validation exceptions.</summary>
    [Serializable]
    public class TopologyValidateException : DTMException
    {
        /// <summary>
        /// Catching this type also catches the add, remove, reposition and fit failures below,
        /// which derive from it; each of them overwrites this HResult with its own.
        /// </summary>
        public TopologyValidateException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public TopologyValidateException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.TopologyValidateException; }
        protected TopologyValidateException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class TopologyValidateAddException : TopologyValidateException
    {
        public TopologyValidateAddException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public TopologyValidateAddException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.TopologyValidateAddException; }
        protected TopologyValidateAddException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class TopologyValidateRemoveException : TopologyValidateException
    {
        public TopologyValidateRemoveException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public TopologyValidateRemoveException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.TopologyValidateRemoveException; }
        protected TopologyValidateRemoveException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class TopologyValidateRepositionException : TopologyValidateException
    {
        public TopologyValidateRepositionException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public TopologyValidateRepositionException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.TopologyValidateRepositionException; }
        protected TopologyValidateRepositionException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class TopologyValidateFitException : TopologyValidateException
    {
        public TopologyValidateFitException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public TopologyValidateFitException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { HResult = HRESULTS.TopologyValidateFitException; }
        protected TopologyValidateFitException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DBAdapterRecordReadException : RuntimeFrameException
    {
        /// <summary>
        /// Record read and write failures share this shape: sender and message only, no DTM id, and
        /// a type-specific HResult set after the base constructor.
        /// </summary>
        public DBAdapterRecordReadException(object sender, string message) : this(sender, message, null) { }
        public DBAdapterRecordReadException(object sender, string message, Exception innerException) : base(sender, message, innerException) { HResult = HRESULTS.DBAdapterRecordReadException; }
        protected DBAdapterRecordReadException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DBAdapterRecordWriteException : RuntimeFrameException
    {
        public DBAdapterRecordWriteException(object sender, string message) : this(sender, message, null) { }
        public DBAdapterRecordWriteException(object sender, string message, Exception innerException) : base(sender, message, innerException) { HResult = HRESULTS.DBAdapterRecordWriteException; }
        protected DBAdapterRecordWriteException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>A database record could not be locked; names the user who holds it, when known.</summary>
    [Serializable]
    public class DBAdapterRecordLockException : RuntimeFrameException
    {
        /// <summary>
        /// Forwards a null inner exception; the owner is stored as passed, without checks.
        /// </summary>
        public DBAdapterRecordLockException(object sender, UserInformation lockOwner, string message) : this(sender, lockOwner, message, null) { }

        public DBAdapterRecordLockException(object sender, UserInformation lockOwner, string message, Exception innerException)
            : base(sender, message, innerException)
        {
            LockOwner = lockOwner;
            HResult = HRESULTS.DBAdapterRecordLockException;
        }

        protected DBAdapterRecordLockException(SerializationInfo info, StreamingContext context) : base(info, context) { }

        /// <summary>
        /// The field target puts NonSerialized on the property's backing field, and nothing writes
        /// LockOwner into the serialized data, so a restored exception has a null owner.
        /// </summary>
        [field: NonSerialized]
        public UserInformation LockOwner { get; private set; }
    }

    /// <summary>Engineering data could not be read (corrupt or of an unknown version).</summary>
    [Serializable]
    public class EngineeringDataReadException : RuntimeFrameException
    {
        public EngineeringDataReadException(object sender, string message) : this(sender, message, null) { }
        /// <summary>
        /// Sets no HResult of its own, so it reports the RuntimeFrameException code.
        /// </summary>
        public EngineeringDataReadException(object sender, string message, Exception innerException) : base(sender, message, innerException) { }
        protected EngineeringDataReadException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class DataCorruptionException : RuntimeFrameException
    {
        public DataCorruptionException(object sender, string message) : this(sender, message, null) { }
        public DataCorruptionException(object sender, string message, Exception innerException) : base(sender, message, innerException) { }
        protected DataCorruptionException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    [Serializable]
    public class RuntimeEnvironmentException : RuntimeFrameException
    {
        public RuntimeEnvironmentException(object sender, string message) : this(sender, message, null) { }
        public RuntimeEnvironmentException(object sender, string message, Exception innerException) : base(sender, message, innerException) { }
        protected RuntimeEnvironmentException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }

    /// <summary>A DTM of an FDT version that the settings disable was met.</summary>
    [Serializable]
    public class FdtVersionDisabledException : RuntimeFrameException
    {
        /// <summary>
        /// No inner exception is taken; the major version is stored as given, with no range check.
        /// </summary>
        public FdtVersionDisabledException(object sender, string message, int fdtMajorVersion)
            : base(sender, message)
        {
            FdtMajorVersion = fdtMajorVersion;
        }

        protected FdtVersionDisabledException(SerializationInfo info, StreamingContext context) : base(info, context) { }

        public int FdtMajorVersion { get; private set; }
    }

    /// <summary>Ends an internal operation early; carries the runtime exception that caused it, if any.</summary>
    [Serializable]
    public class InternalCancelException : RuntimeFrameException
    {
        /// <summary>
        /// Chains with a null cause, which gives the message "Operation cancelled." and no inner
        /// exception.
        /// </summary>
        public InternalCancelException(object sender)
            : this(sender, null)
        {
        }

        /// <summary>
        /// With a cause, its message is reused and it also becomes InnerException;
        /// GetCausalException given this cancel exception returns the cancel exception itself, not
        /// its cause.
        /// </summary>
        public InternalCancelException(object sender, RuntimeFrameException cause)
            : base(sender, cause != null ? cause.Message : "Operation cancelled.", cause)
        {
            // Cause and InnerException refer to the same object; Cause is typed so callers reach
            // the RuntimeFrameException without a cast.
            Cause = cause;
        }

        protected InternalCancelException(SerializationInfo info, StreamingContext context) : base(info, context) { }

        /// <summary>
        /// Not part of the serialized data; after deserialization the cause is reachable only
        /// through InnerException.
        /// </summary>
        public RuntimeFrameException Cause { get; private set; }
    }
}
