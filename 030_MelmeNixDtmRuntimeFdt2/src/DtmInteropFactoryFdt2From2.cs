using System;
using Fdt;
using Fdt.Common;
using Fdt.Dtm;
using Fdt.Frame;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Factory for the FDT 2 side of interop, keyed by a source FDT version of 2. It has to be
    /// initialized before the communication channel adapter is used, because that adapter passes
    /// the stored base aspects on.
    /// </summary>
    public class DtmInteropFactoryFdt2From2 : IDtmInteropFactoryFdt2
    {
        #region Ctors
        /// <summary>
        /// Default constructor (usually invoked by the .NET runtime to create object). 
        /// Used by .NET ClassExtensionLibrary loading mechanisms.
        /// </summary>
        public DtmInteropFactoryFdt2From2()
        {
        }
        #endregion

        #region Interface Methods

        #region IDtmInteropFactory
        int IDtmInteropFactory.SourceFdtVersion => 2;

        /// <summary>
        /// Initializes this factory instance with provided base AspectsFdt2 instance.
        /// </summary>
        /// <param name="baseAspects"></param>
        public void Initialize(IBaseAspects baseAspects)
        {
            // Stored here and later handed to every CommunicationChannelProxy created by Adapt.
            // Until Initialize runs, the value is null.
            _baseAspects = baseAspects;
        }

        /// <summary>
        /// Replacement is allowed when the new type either uses the stored dataset format or lists
        /// it as readable. Formats are compared by Id only.
        /// </summary>
        public bool ValidateReplaceOnDatasetFormat(ITypeInfoProvider oldType, ITypeInfoProvider newType, out String errorMessage)
        {
            // Both providers must be FDT 2 type info providers. A null argument also fails this
            // cast, so it raises ArgumentException rather than ArgumentNullException.
            var oldInfo = oldType as ITypeInfoProviderFdt2 ?? throw new ArgumentException($"oldType must be of type {typeof(ITypeInfoProviderFdt2)}", nameof(oldType));
            var newInfo = newType as ITypeInfoProviderFdt2 ?? throw new ArgumentException($"newType must be of type {typeof(ITypeInfoProviderFdt2)}", nameof(newType));

            // Validate compliance of target DTM with base FDT version requirements
            // (All FDT3+ DTMs will also return FDT2 because they support FDT2 for its compliance level)
            var storedDfv = oldInfo.CurrentDataSetFormat;
            // Used may be null. In that case the comparison is false and the read-supported list
            // is checked next.
            if (newInfo.Fdt2TypeInfo.DatasetFormats.Used?.Id == storedDfv.Id)
            {
                errorMessage = string.Empty;
                return true; // success!
            }
            else if (newInfo.Fdt2TypeInfo.DatasetFormats.ReadSupported?.Exists(dsf => dsf.Id == storedDfv.Id) ?? false)
            {
                errorMessage = string.Empty;
                return true; // success!
            }

            // errorMessage is always assigned before returning, as the out parameter requires.
            errorMessage = "The target device created by this DTM does not match the the originally specified device.(Dataset formats).";
            return false; // failure!
        }
        #endregion IDtmInteropFactory

        #region IDtmInteropFactoryFdt2
        /// <summary>
        /// An FDT 2 container is required. Any other container type, including null, is rejected
        /// with InvalidOperationException.
        /// </summary>
        IDtmProxy IDtmInteropFactoryFdt2.Adapt(IDtmContainer dtmContainer, Guid ownerDtmSystemTag)
        {
            var dtmContainerFdt2 = dtmContainer as IDtmContainerFdt2;
            if (!(dtmContainer is IDtmContainerFdt2))
            {
                throw new InvalidOperationException("DtmContainer is not an FDT 2 container");
            }
            return InternalFactoryFdt2.CreateDtmProxy(dtmContainerFdt2, ownerDtmSystemTag);
        }

        /// <summary>
        /// Creates a new <see cref="ICommunicationChannelProxy"/> which serves as a wrapper around the
        /// DtmContainer provided as parameter
        /// </summary>
        /// <param name="commChannelContainer">The wrapped DtmContainer</param>
        /// <returns><see cref="ICommunicationChannelProxy"/> wrapper instance</returns>
        ICommunicationChannelProxy IDtmInteropFactoryFdt2.Adapt(ICommChannelContainer commChannelContainer, Guid ownerDtmSystemTag)
        {
            if (commChannelContainer == null)
                throw new ArgumentNullException(nameof(commChannelContainer));

            // This checks the interface type rather than the FDT version number, so any
            // implementation of ICommChannelContainerFdt2 is accepted.
            var commChannelContainerFdt2 = commChannelContainer as ICommChannelContainerFdt2;
            if (commChannelContainerFdt2 == null)
                throw new InvalidOperationException("NetworkObjectContainer is not an FDT 2 container");

            // wrap the communication channel
            return new Frame.Proxies.CommunicationChannelProxy(_baseAspects, commChannelContainerFdt2);
        }

        /// <summary>
        /// Helper method to return the type info of the passed ITypeInfoProvider
        /// </summary>
        /// <param name="typeInfoProvider">ITypeInfoProvider to get type info of</param>
        /// <returns>Type info of the provider</returns>
        /// <exception cref="System.InvalidOperationException">if ITypeInfoProvider is no ITypeInfoProviderFdt2</exception>
        TypeInfo IDtmInteropFactoryFdt2.GetTypeInfo(ITypeInfoProvider typeInfoProvider)
        {
            // A null provider also fails the type check and is reported as
            // InvalidOperationException.
            var fdt2TypeInfoProvider = typeInfoProvider as ITypeInfoProviderFdt2;
            if (!(typeInfoProvider is ITypeInfoProviderFdt2))
            {
                throw new InvalidOperationException("DtmContainer is not an FDT 2 container");
            }
            return fdt2TypeInfoProvider.Fdt2TypeInfo;
        }
        #endregion IDtmInteropFactoryFdt2

        #endregion

        #region private members

        private IBaseAspects _baseAspects;

        #endregion
    }
}
