/*
 * Read-only description of one device type variant: its variant name, descriptive info and order
 * code.
 */
using Ralronex.Fdt100;

namespace MelmeNix.Runtime
{
    public interface IDeviceTypeVariantFdt1
    {
        string Variant
        {
            get;
        }
        string VariantInfo
        {
            get;
        }
        string OrderCode
        {
            get;
        }
    }
}
