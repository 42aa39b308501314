/*
 * Reads and writes four values in a fixed order (DtmType, DtmProgId, XmlDeviceTypeInfo,
 * SupportedFdtVersion), so Serialize and Deserialize must stay in step. On read, the stored
 * version is normalised by EnsureFdtVersionValid. If reading it raises a
 * TargetInvocationException, the version passed in by the caller is used instead.
 */
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;

using Fdt.Dtm;

namespace MelmeNix.Runtime.Persistence.Version300.TypeInfoProviders
{
    internal sealed class Fdt12XTypeInfoProvider : TypeInfoProvider
    {
        [SuppressMessage("Microsoft.Naming", "CA1709:IdentifiersShouldBeCasedCorrectly", MessageId="ID", 
            Justification = "Unfortunately, this is some published API that was originally written in .NET 1.1. It cannot be changed anymore without breaking the API.")]
        public string DtmProgId { get; private set; }
        public string XmlDeviceTypeInfo { get; private set; }

        #region methods overridden from TypeInfoProvider
        public override void Serialize(IFormatter formatter, Stream stream)
        {
            formatter.Serialize(stream, DtmType);
            formatter.Serialize(stream, DtmProgId);
            formatter.Serialize(stream, XmlDeviceTypeInfo);
            // The version is written last, which lets the reader isolate just this value in its
            // try block.
            formatter.Serialize(stream, SupportedFdtVersion);
        }

        public override void Deserialize(FDTVersion fdtVersion, IFormatter formatter, Stream stream)
        {
            DtmType = (DtmCategory)formatter.Deserialize(stream);
            DtmProgId = (string)formatter.Deserialize(stream);
            XmlDeviceTypeInfo = (string)formatter.Deserialize(stream);

            try
            {
                // Only TargetInvocationException is caught here. Other failures, including a
                // stored object that is not an FDTVersion, propagate to the caller.
                FDTVersion deserializedFdtVersion = (FDTVersion)formatter.Deserialize(stream);
                SupportedFdtVersion = EnsureFdtVersionValid(deserializedFdtVersion);
            }
            catch (TargetInvocationException)
            {
                // it is possible that FDTVersion can not be serialized in a binary format.
                // Therefore use the given value and continue.
                SupportedFdtVersion = fdtVersion;
            }
        }
        #endregion
        #region private methods
        /// <summary>
        /// A null version or one with Major 0 becomes FDTVersion.FdtVersion12, and any other value
        /// is returned unchanged. For example, a stored version with Major 0 reads back as
        /// FdtVersion12.
        /// </summary>
        private FDTVersion EnsureFdtVersionValid(FDTVersion fdtVersion)
        {
            if (fdtVersion == null || fdtVersion.Major == 0)
            {
                return FDTVersion.FdtVersion12;
            }
            else
            {
                return fdtVersion;
            }
        }
        #endregion
    }
}
