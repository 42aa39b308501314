using MelmeNix.Runtime;
using MelmeNix.Runtime.Persistence.Version310.TypeInfoProviders;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// Device type variants of an FDT 1.2 DTM: the selection rule is the one of the project data's
    /// <see cref="Fdt12XDeviceTypeVariant"/>.
    /// </summary>
    internal static class DeviceTypeVariantFdt1
    {
        /// <summary>
        /// Reduces the device type XML to the given variant (the DeviceTypeVariants node becomes the selected variant).
        /// </summary>
        internal static void UseTypeVariant(IDeviceTypeVariantFdt1 variant, ref string typeInfoXml)
        {
            Fdt12XDeviceTypeVariant.ApplyVariantXml(
                variant == null ? null : new Fdt12XDeviceTypeVariant(variant.Variant, variant.VariantInfo, variant.OrderCode),
                ref typeInfoXml);
        }
    }
}
