using System;
using Fdt.Dtm;
using Fdt.Frame;
using MelmeNix.DtmInterop;
using MelmeNix.Runtime;
using MelmeNix.DtmRuntime.Fdt3.Frame.Proxies;
using Fdt.Dtm.Network.Dataset;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Interop factory for FDT3 with source version FDT3.
    /// </summary>
    public class DtmInteropFactoryFdt3From3 : IDtmInteropFactoryFdt3
    {
        /// <summary>
        /// Set by Initialize; Adapt for a channel passes it to the proxy, so Initialize must run
        /// first.
        /// </summary>
        private IBaseAspects m_baseAspects;

        /// <summary>
        /// Initializes a new instance of the <see cref="DtmInteropFactoryFdt3From3"/> class.
        /// </summary>
        public DtmInteropFactoryFdt3From3()
        {
            /* just shut up stylecop */
        }

        /// <summary>
        ///     Expose source fdt version of interop provider.
        /// </summary>
        int IDtmInteropFactory.SourceFdtVersion => 3;

        /// <summary>
        /// Initializes the factory.
        /// </summary>
        /// <param name="baseAspects">The services container.</param>
        public void Initialize(IBaseAspects baseAspects)
        {
            m_baseAspects = baseAspects;
        }

        /// <summary>
        /// Validates the replacement of an interface dataset types.
        /// </summary>
        /// <param name="oldType">The old type.</param>
        /// <param name="newType">The new type.</param>
        /// <param name="errorMessage">The validation error.</param>
        /// <returns>Dataset format validation result.</returns>
        /// <exception cref="System.ArgumentException">Expects to be of type FdtRuntime.ITypeInfo - oldType
        ///     or
        ///     Expects to be of type FdtRuntime.ITypeInfo - newType</exception>
        public bool ValidateReplaceOnDatasetFormat(ITypeInfoProvider oldType, ITypeInfoProvider newType, out string errorMessage)
        {
            // Both arguments must be FDT 3 providers, otherwise ArgumentException is thrown before
            // any dataset check.
            var oldTypeFdt3 = oldType as ITypeInfoProviderFdt3;
            if(oldTypeFdt3 == null)
            {
                throw new ArgumentException($@"Expects to be of type {typeof(ITypeInfoProviderFdt3)}", nameof(oldType));
            }

            var newTypeFdt3 = newType as ITypeInfoProviderFdt3;
            if(newTypeFdt3 == null)
            {
                throw new ArgumentException($@"Expects to be of type {typeof(ITypeInfoProviderFdt3)}", nameof(newType));
            }

            var oldDs = oldTypeFdt3.CurrentDataSetFormat;
            var newDs = newTypeFdt3.Fdt3TypeInfo.DatasetFormats.Used?.Id;
            // Accepts the new type when its used dataset format id equals the current format id; a
            // null used format skips this check.
            if(newDs != null && newDs == oldDs.Id)
            {
                errorMessage = string.Empty;
                return true;
            }

            // Otherwise accepts it when the new type can read the current format; a null
            // ReadSupported list counts as not readable.
            if(newTypeFdt3.Fdt3TypeInfo.DatasetFormats.ReadSupported?.Exists(format => format.Id == oldDs.Id) == true)
            {
                errorMessage = string.Empty;
                return true;
            }

            errorMessage = $"Error:We support legacy DTMs being used in base controls in following cases:{Environment.NewLine}1. The dataset used for device connection should be EIP Assembly datasets.{Environment.NewLine}2. The new dataset should support read only project off the dataset being used for device.";
            return false;
        }

        IDtmProxy IDtmInteropFactoryFdt3.Adapt(IDtmContainer source, Guid ownerDtmSystemTag)
        {
            var dtmContainerFdt3 = source as IDtmContainerFdt3;
            // Anything that is not IDtmContainerFdt3, null included, throws
            // InvalidOperationException.
            if(!(source is IDtmContainerFdt3))
            {
                throw new InvalidOperationException(InteropProviderResources.DtmInteropFactoryFdt3From3001);
            }

            return InternalFactoryFdt3.CreateDtmProxy(dtmContainerFdt3, ownerDtmSystemTag);
        }

        ICommunicationChannelProxy IDtmInteropFactoryFdt3.Adapt(ICommChannelContainer source, Guid ownerDtmSystemTag)
        {
            if(source == null)
            {
                throw new ArgumentNullException(InteropProviderResources.DtmInteropFactoryFdt3FromFdt2004);
            }

            var commChannelContainerFdt3 = source as ICommChannelContainerFdt3;
            if(commChannelContainerFdt3 == null)
            {
                throw new InvalidOperationException(InteropProviderResources.DtmInteropFactoryFdt3FromFdt2005);
            }

            return new CommunicationChannelProxy(m_baseAspects, commChannelContainerFdt3);
        }

        TypeInfo IDtmInteropFactoryFdt3.GetTypeInfo(ITypeInfoProvider source)
        {
            var typeInfoFdt3 = source as ITypeInfoProviderFdt3;
            // A null source or a non-FDT 3 provider throws InvalidOperationException.
            if(!(source is ITypeInfoProviderFdt3))
            {
                throw new InvalidOperationException(InteropProviderResources.DtmInteropFactoryFdt3From3001);
            }

            return typeInfoFdt3.Fdt3TypeInfo;
        }
    }
}
