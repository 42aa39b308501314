/*
 * Adapts FDT 2.0 DTM and communication channel containers into FDT frame proxies, and checks
 * whether a replacement DTM can read the dataset format of the DTM it replaces. Initialize must
 * run before the communication channel Adapt, because each channel proxy receives the base aspects
 * stored there. Each adapter casts the general container to its FDT 2 interface and throws
 * InvalidOperationException when that fails. DTM proxies are built by InternalFactoryFdt2, while
 * type info is read from the container's device type info provider.
 */
using System;
using MelmeNix.Runtime;
using MelmeNix.DtmRuntime.Fdt2.Frame;
using MelmeNix.DtmRuntime.Fdt2.Frame.Proxies;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Public DTM interop creator for FDT 2.0.
    /// </summary>
    public class DtmInteropFactoryFdt2From2 : IDtmInteropFactory, IDtmInteropFactoryFdt2
    {
        private IBaseAspects _baseAspects;

        #region IDtmInteropFactory
        int IDtmInteropFactory.SourceFdtVersion
        {
            get => 2;
        }

        /// <inheritdoc />
        public void Initialize(IBaseAspects baseAspects)
        {
            // Until this runs the field is null, and that null is what CommunicationChannelProxy
            // instances created by the channel Adapt receive.
            this._baseAspects = baseAspects;
        }


        /// <summary>
        /// Both providers must be FDT 2 providers, otherwise an ArgumentException names the
        /// offending parameter.
        /// </summary>
        public bool ValidateReplaceOnDatasetFormat(ITypeInfoProvider oldType, ITypeInfoProvider newType, out string errorMessage)
        {
            ITypeInfoProviderFdt2 oldTypeInfo = oldType as ITypeInfoProviderFdt2 ?? throw new ArgumentException($"Method ValidateReplaceOnDatasetFormat expects old provider of type {typeof(ITypeInfoProviderFdt2)}", nameof(oldType));
            ITypeInfoProviderFdt2 newTypeInfo = newType as ITypeInfoProviderFdt2 ?? throw new ArgumentException($"Method ValidateReplaceOnDatasetFormat expects old provider of type {typeof(ITypeInfoProviderFdt2)}", nameof(newType));

            var oldDatasetFormat = oldTypeInfo.CurrentDataSetFormat;
            // The old side uses its current format, the new side its used format; Used?.Id gives
            // null when the new type info declares no used format.
            var newDatasetFormat = newTypeInfo.Fdt2TypeInfo.DatasetFormats.Used?.Id;

            // if this is a case of a FDT 2.x new dtm in a FDT2.0 container
            // (in this case, UsedDateSetFormat is null but ReadSupported is not null & valid)
            if ((newDatasetFormat != null && newDatasetFormat == oldDatasetFormat.Id) ||
                (newTypeInfo.Fdt2TypeInfo.DatasetFormats.ReadSupported?.Exists(dsFormat => dsFormat.Id == oldDatasetFormat.Id) ?? false))
            {
                // Accepted when the new used id equals the old current id, or when any
                // ReadSupported entry has that id. A null ReadSupported counts as no match.
                // Example: old id A, new Used null, ReadSupported [A, B] gives true.
                errorMessage = string.Empty;
                return true;
            }
            // On success the message is the empty string; only this path returns false.
            errorMessage = "The new DTM does not support the dataset format that is used by the old DTM.";
            return false;
        }
        #endregion

        Fdt.Frame.IDtmProxy IDtmInteropFactoryFdt2.Adapt(IEventDispatcherFdt2 fdt2EventDispatcher, IDtmContainer dtmContainer, Guid ownerDtmSystemTag)
        {
            if (!(dtmContainer is IDtmContainerFdt2 dtmContainerFdt2))
                throw new InvalidOperationException($"Unable to cast {nameof(dtmContainer)} to {nameof(IDtmContainerFdt2)}!");
            // The owner system tag is passed through unchanged to the proxy factory.
            return InternalFactoryFdt2.CreateDtmProxy(dtmContainerFdt2, ownerDtmSystemTag);
        }


        Fdt.Frame.ICommunicationChannelProxy IDtmInteropFactoryFdt2.Adapt(ICommChannelContainer commChannelContainer, Guid ownerDtmSystemTag)
        {
            // The null check comes first, so a null argument raises ArgumentNullException rather
            // than the cast failure below.
            if (commChannelContainer == null)
                throw new ArgumentNullException(nameof(commChannelContainer));

            if (!(commChannelContainer is ICommChannelContainerFdt2 fdt2CommChannelContainer))
                throw new InvalidOperationException($"Unable to cast {nameof(commChannelContainer)} to {nameof(ICommChannelContainerFdt2)}!");
            return new CommunicationChannelProxy(_baseAspects, fdt2CommChannelContainer);
        }

        Fdt.Dtm.TypeInfo IDtmInteropFactoryFdt2.GetTypeInfo(IDtmContainer container)
        {
            var _container = container as IDtmContainerFdt2;

            if (!(container is IDtmContainerFdt2))
                throw new InvalidOperationException($"Unable to cast {nameof(container)} to {nameof(IDtmContainerFdt2)}!");
            // The result comes from the container's device type info provider, read as an FDT 2
            // provider.
            return (_container.DtmDeviceTypeInfo as ITypeInfoProviderFdt2).Fdt2TypeInfo;
        }
    }
}
