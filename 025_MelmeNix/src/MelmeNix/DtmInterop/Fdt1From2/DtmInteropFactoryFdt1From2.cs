/*
 * Turns FDT 2 DTM containers and communication-channel containers into objects that FDT 1 frame
 * code can use. Initialize has to run first, because it stores the base aspects that both Adapt
 * methods hand on; adapting before it passes null. The DTM path wraps the container in a
 * DtmInteropInfoProviderFdt1FromFdt2 and picks a DTM wrapper by whether process data is supported.
 * The channel path wraps an FDT 2 channel in an interop communication object placed behind a
 * synchronizer. Replacing a dataset format from FDT 2 to FDT 1 is checked for argument types and
 * is then refused every time.
 */
using System;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.DtmInterop.Interfaces;
using MelmeNix.DtmInterop.Utilities;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Interfaces.Fdt1;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Interfaces.Fdt2;

namespace MelmeNix.DtmInterop.Fdt1From2
{
    public class DtmInteropFactoryFdt1From2 : IDtmInteropFactory, IDtmInteropFactoryFdt1
    {
        #region Private fields

        private IBaseAspects aspects;

        #endregion

        #region IDtmInteropFactory Members

        /// <summary>
        /// Marks FDT 2 as the version that this factory adapts from.
        /// </summary>
        int IDtmInteropFactory.SourceFdtVersion => 2;

        #endregion

        #region IDtmInteropFactoryFdt1 Members

        public void Initialize(IBaseAspects baseAspects)
        {
            aspects = baseAspects;
        }

        #endregion

        #region IDtmInteropFactoryFdt2 Members

        public bool ValidateReplaceOnDatasetFormat(ITypeInfoProvider oldType, ITypeInfoProvider newType, out string errorMessage)
        {
            // The old type has to be FDT 2 and the new one FDT 1; any other combination throws
            // ArgumentException instead of returning false.
            if (oldType is not ITypeInfoProviderFdt2)
                throw new ArgumentException(string.Format(RuntimeFrameResources.ArgumentExceptionTypeIsNotAsExpected,
                    typeof(ITypeInfoProviderFdt2)), nameof(oldType));
            if (newType is not ITypeInfoProviderFdt1)
                throw new ArgumentException(string.Format(RuntimeFrameResources.ArgumentExceptionTypeIsNotAsExpected,
                    typeof(ITypeInfoProviderFdt1)), nameof(newType));

            // Once the types pass, the method refuses in every case and supplies the resource
            // error message.
            errorMessage = RuntimeFrameResources.ValidateReplaceOnDatasetFormatErrorMessage;
            return false;
        }

        IDtm IDtmInteropFactoryFdt1.Adapt(IDtmContainer dtmContainer, Guid systemTag)
        {
            // A null container also fails this pattern check, so it throws
            // InvalidOperationException and not ArgumentNullException.
            if (dtmContainer is not IDtmContainerFdt2 dtmContainerFdt2)
                throw new InvalidOperationException(string.Format(RuntimeFrameResources.InvalidOperationTypeIsNotAsExpected, typeof(IDtmContainerFdt2)));

            var interopInfoProvider = new DtmInteropInfoProviderFdt1FromFdt2(dtmContainerFdt2, systemTag);
            return AdaptToFdt1(aspects, interopInfoProvider);
        }

        IFdtCommunication IDtmInteropFactoryFdt1.Adapt(ICommChannelContainer commChannelContainer, Guid systemTag)
        {
            // Null is checked on its own so that it gets ArgumentNullException before the type
            // check can throw ArgumentException.
            if (commChannelContainer == null)
                throw new ArgumentNullException(nameof(commChannelContainer));

            if (commChannelContainer is not ICommChannelContainerFdt2 commChannelContainerFdt2)
                throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionCommChannelContainerNotFdt2Channel, nameof(commChannelContainer));

            var interopService = new InteropCommunicationFdt1(aspects, commChannelContainerFdt2, systemTag);
            return NativeUtilities.CreateFdtCommunicationSynchronizer(interopService);
        }

        public static IDtm AdaptToFdt1(IBaseAspects baseAspects, IDtmInteropInfoProviderFdt1 interopInfoProvider)
        {
            // With the provider built above, this reads whether the container's running DTM
            // exposes process data.
            if(!interopInfoProvider.SupportProcessData)
            {
                return new InteropDtmFdt1(baseAspects, interopInfoProvider);
            }

            return new InteropDtmFdt1WithChannels(baseAspects, interopInfoProvider);
        }

        #endregion
    }
}
