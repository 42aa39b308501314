/*
 * Routes runtime-factory calls to one of several per-version frame-scope factories, using the FDT
 * major version of the argument as an index into the array given at construction.
 * BuildDeviceTypeIdentifier, CreateTypeInfoProvider and CreateDeviceIdentificationEntry forward
 * straight to the chosen element. DeserializeTypeInfoProvider also checks the version and reads it
 * from the serialized text when the caller passes 0. It then turns a disabled version or a null
 * result into exceptions.
 */
using System;
using System.Text;
using MelmeNix.DtmInterop;
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.Runtime.FdtVersioning
{
    internal class DtmRuntimeFactoryFrameScopeRouter : BaseAspectsCore, IDtmRuntimeFactoryFrameScope, IRuntimeFactory
    {
        /// <summary>
        /// Indexed by FDT major version, so element n serves data whose major version is n. An
        /// element that is not an IDtmRuntimeFactory marks that version as disabled in
        /// DeserializeTypeInfoProvider.
        /// </summary>
        private readonly IDtmRuntimeFactoryFrameScope[] _dtmRuntimeFactoryFrameScopes;

        public DtmRuntimeFactoryFrameScopeRouter(IBaseAspects baseAspects, IDtmRuntimeFactoryFrameScope[] dtmRuntimeFactoryFrameScopes) : base(baseAspects)
        {
            _dtmRuntimeFactoryFrameScopes = dtmRuntimeFactoryFrameScopes;
        }

        string IRuntimeFactory.BuildDeviceTypeIdentifier(IDeviceTypeInfoEntry dtmInfoEntry)
        {
            if (dtmInfoEntry == null) throw new ArgumentNullException("dtmInfoEntry");
            // The chosen element is cast to IRuntimeFactory, so every element must implement that
            // interface as well as IDtmRuntimeFactoryFrameScope.
            return ((IRuntimeFactory)_dtmRuntimeFactoryFrameScopes[FdtVersions.GetMajor(dtmInfoEntry)]).BuildDeviceTypeIdentifier(dtmInfoEntry);
        }

        ITypeInfoProvider IRuntimeFactory.CreateTypeInfoProvider(IDeviceTypeInfoEntry dtmInfoEntry)
        {
            if (dtmInfoEntry == null) throw new ArgumentNullException("dtmInfoEntry");
            return ((IRuntimeFactory)_dtmRuntimeFactoryFrameScopes[FdtVersions.GetMajor(dtmInfoEntry)]).CreateTypeInfoProvider(dtmInfoEntry);
        }

        ITypeInfoProvider IRuntimeFactory.DeserializeTypeInfoProvider(byte[] serializedDtmInfo, int fdtVersionMajor)
        {
            if (serializedDtmInfo == null) throw new ArgumentNullException("serializedDtmInfo");

            // The range is checked before the 0 case is resolved; with a 3-element array, 0, 1 and
            // 2 pass, while 3 or -1 are reported as corrupt data.
            if (fdtVersionMajor >= _dtmRuntimeFactoryFrameScopes.Length || fdtVersionMajor < 0)
            {
                throw new DataCorruptionException(this, Resources.FrameResources.DtmRuntimeFactoryFrameScopeRouter001);
            }

            int effectiveFdtVersion = fdtVersionMajor;
            // A major version of 0 is replaced by the version found in the serialized text itself.
            if (fdtVersionMajor == 0)
            {
                effectiveFdtVersion = GetFdtVersionFromSerializedTypeInfo(serializedDtmInfo);
            }

            IDtmRuntimeFactoryFrameScope dtmRuntimeFactoryFrameScope = _dtmRuntimeFactoryFrameScopes[effectiveFdtVersion];
            // A slot that does not implement IDtmRuntimeFactory is reported as a disabled FDT
            // version, and the exception carries that version number.
            IDtmRuntimeFactory dtmRuntimeFactory = dtmRuntimeFactoryFrameScope as IDtmRuntimeFactory;

            if (dtmRuntimeFactory == null)
            {
                throw new FdtVersionDisabledException(this, string.Format(Resources.FrameResources.DtmRuntimeFactoryFrameScopeRouter002, effectiveFdtVersion), effectiveFdtVersion);
            }

            ITypeInfoProvider typeInfoProvider = ((IRuntimeFactory)_dtmRuntimeFactoryFrameScopes[effectiveFdtVersion]).DeserializeTypeInfoProvider(serializedDtmInfo, effectiveFdtVersion);
            // A null provider from the version factory is treated as corrupt input, so callers
            // never receive null from this method.
            if (typeInfoProvider == null)
            {
                throw new DataCorruptionException(this, Resources.FrameResources.DtmRuntimeFactoryFrameScopeRouter001);
            }

            return typeInfoProvider;
        }

        private int GetFdtVersionFromSerializedTypeInfo(byte[] serializedDtmInfo)
        {
            try
            {
                var dtmInfo = Encoding.UTF8.GetString(serializedDtmInfo);
                // Finds the first occurrence of the marker and reads exactly one character after
                // it, so only single-digit versions can be recovered; for text containing <Frame
                // Use=2 the substring is "2" and the result is 2.
                int pos = dtmInfo.IndexOf("<Frame Use=", StringComparison.Ordinal);
                int int16 = Convert.ToInt16(dtmInfo.Substring(pos + "<Frame Use=".Length, 1));
                return int16;
            }
            catch (Exception)
            {
                // Any failure while reading the version, such as a non-digit after the marker or
                // an index past the end of the text, is rethrown as DataCorruptionException.
                throw new DataCorruptionException(this, Resources.FrameResources.DtmRuntimeFactoryFrameScopeRouter001);
            }
        }

        IDeviceIdentificationEntry IDtmRuntimeFactoryFrameScope.CreateDeviceIdentificationEntry(IDtmCatalogData dtmCatalogData, DTMCatalogDataset.DeviceIdentificationRow deviceIdentificationRow)
        {
            if (dtmCatalogData == null) throw new ArgumentNullException("dtmCatalogData");
            if (deviceIdentificationRow == null) throw new ArgumentNullException("deviceIdentificationRow");

            // The version comes from the catalog row chain from device identification to device
            // type to DTM info to FDT version, and its Major value selects the frame-scope
            // factory.
            int dtmVersion = deviceIdentificationRow.DeviceTypeRow.DTMInfoRow.FdtVersionRow.Major;
            return _dtmRuntimeFactoryFrameScopes[dtmVersion].CreateDeviceIdentificationEntry(dtmCatalogData, deviceIdentificationRow);
        }
    }
}
