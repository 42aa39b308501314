/*
 * Frame-scope factory for a disabled FDT version or for version 0: every factory member throws.
 * Version 0 yields InvalidOperationException, and any other version yields
 * FdtVersionDisabledException carrying that version. The last message thrown is kept and exposed
 * through ExceptionMessage.
 */
namespace MelmeNix.Runtime.FdtVersioning
{
    using MelmeNix.DtmRuntime;
    using MelmeNix.Runtime.Exceptions;
    using System.Diagnostics.CodeAnalysis;
    using System.Globalization;

    [SuppressMessage("Reliability", "CA2000:Objekte verwerfen, bevor Bereich verloren geht", Justification = "Dies wird im Erfolgsfall übernommen, sonst entsprechend entsorgt.")]
    internal class DtmRuntimeFactoryFrameScopeNullObject : IDtmRuntimeFactoryFrameScope, IRuntimeFactory
    {
        private readonly int fdtMajorVersion;
        /// <summary>
        /// Null until a factory member is called; each call overwrites it with the same text.
        /// </summary>
        private string exceptionMessage;

        public DtmRuntimeFactoryFrameScopeNullObject(int fdMajorVersion)
        {
            this.fdtMajorVersion = fdMajorVersion;
        }

        string IRuntimeFactory.BuildDeviceTypeIdentifier(IDeviceTypeInfoEntry typeInfoProvider)
        {
            this.ThrowExceptionAlways();
            // Never reached, because ThrowExceptionAlways does not return.
            return null;
        }

        ITypeInfoProvider IRuntimeFactory.CreateTypeInfoProvider(IDeviceTypeInfoEntry diagAspects)
        {
            this.ThrowExceptionAlways();
            return null;
        }

        ITypeInfoProvider IRuntimeFactory.DeserializeTypeInfoProvider(byte[] binaryData, int startIndex)
        {
            this.ThrowExceptionAlways();
            return null;
        }

        IDeviceIdentificationEntry IDtmRuntimeFactoryFrameScope.CreateDeviceIdentificationEntry(IDtmCatalogData catalogData, DTMCatalogDataset.DeviceIdentificationRow deviceIdentificationRow)
        {
            this.ThrowExceptionAlways();
            return null;
        }

        private void ThrowExceptionAlways()
        {
            // no version
            if (this.fdtMajorVersion == 0)
            {
                // Version 0 has no runtime, so this case gets a plain InvalidOperationException.
                this.exceptionMessage = string.Format(CultureInfo.InvariantCulture, "Type `null object for FDT{0}', version 0 does not exist, but is needed by another version, otherwise the type should be removed from the Persistence assembly during the project update.", this.fdtMajorVersion);
                throw new System.InvalidOperationException(this.exceptionMessage);
            }

            // The message is stored before the throw, so it can still be read through
            // ExceptionMessage afterwards.
            this.exceptionMessage = string.Format(CultureInfo.InvariantCulture, "The FDT {0} interoperability is disabled, but an FDT {0} type was detected. To solve this problem you need to remove all FDT {0} type instances, delete the catalog, and re-import the catalog to generate the new project persistence assembly version.", this.fdtMajorVersion);
            throw new FdtVersionDisabledException(null, this.exceptionMessage, this.fdtMajorVersion);
        }

        /// <summary>
        /// Returns null if no factory member has been called yet.
        /// </summary>
        public string ExceptionMessage => this.exceptionMessage;
    }
}
