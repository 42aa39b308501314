/*
 * Maps persisted type-info providers from the 3.0.0 and 3.1.0 formats to the current provider
 * types. The base-type overloads test the runtime type and forward to the specific FDT1.2x or FDT2
 * overload. Any other subtype raises NotSupportedException.
 */
using System;

namespace MelmeNix.Runtime.Persistence.ProjectConversion {
    internal static class Converter {
        public static TypeInfoProvider Convert(Version310.TypeInfoProviders.TypeInfoProvider provider) {
            var fdt12xProvider = provider as Version310.TypeInfoProviders.Fdt12xTypeInfoProvider;
            if (fdt12xProvider != null)
                return Convert(fdt12xProvider);

            var fdt2Provider = provider as Version310.TypeInfoProviders.Fdt2TypeInfoProvider;
            if (fdt2Provider != null)
                return Convert(fdt2Provider);

            // A null provider fails both casts and then throws NullReferenceException here instead
            // of NotSupportedException.
            throw new NotSupportedException(string.Format("Not supported type {0}", provider.GetType()));
        }

        public static Fdt12xTypeInfoProvider Convert(Version310.TypeInfoProviders.Fdt12xTypeInfoProvider provider) {
            return new Fdt12xTypeInfoProvider(provider.DTMType,
                                provider.DtmProgId, provider.XmlDeviceTypeInfo, provider.SupportedFDTVersion);
        }

        public static Fdt2TypeInfoProvider Convert(Version310.TypeInfoProviders.Fdt2TypeInfoProvider provider) {
            // Only the FDT2 type info carries over; both FDT2 overloads pass null as the second
            // constructor argument.
            return new Fdt2TypeInfoProvider(provider.Fdt2TypeInfo, null);
        }

        public static TypeInfoProvider Convert(Version300.TypeInfoProviders.TypeInfoProvider provider) {
            var fdt12xProvider = provider as Version300.TypeInfoProviders.Fdt12XTypeInfoProvider;
            if (fdt12xProvider != null)
                return Convert(fdt12xProvider);

            var fdt2Provider = provider as Version300.TypeInfoProviders.Fdt2TypeInfoProvider;
            if (fdt2Provider != null)
                return Convert(fdt2Provider);

            throw new NotSupportedException(string.Format("Not supported type {0}", provider.GetType()));
        }

        public static Fdt12xTypeInfoProvider Convert(Version300.TypeInfoProviders.Fdt12XTypeInfoProvider provider) {
            return new Fdt12xTypeInfoProvider(provider.DtmType,
                                provider.DtmProgId, provider.XmlDeviceTypeInfo, provider.SupportedFdtVersion);
        }

        public static Fdt2TypeInfoProvider Convert(Version300.TypeInfoProviders.Fdt2TypeInfoProvider provider) {
            return new Fdt2TypeInfoProvider(provider.TypeInfo, null);
        }
    }
}
