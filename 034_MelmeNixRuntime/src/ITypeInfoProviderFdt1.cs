using Ralronex.Fdt100;
using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Provides general and FDT1.2.x specific information about a single DTM. In case of a catalog entry, an object of
    /// this type only contains general information (e.g. name, supplier, catalog path...). When instantiating a DTM,
    /// this provider may provide more detailed information about the DTM e.g. from the DTM's XML device type information
    /// etc.. In case the DTM supports FDT1.2.x, the provider can also describe the DTM's fdtdata.xml object (e.g. how to
    /// show the DTM's GUI...).
    /// </summary>
    public interface ITypeInfoProviderFdt1 : ITypeInfoProvider, IComparable
    {
        #region Properties

        /// <summary>
        /// Classification of the DTM
        /// </summary>
        DTMClassification Classification
        {
            get;
        }

        /// <summary>
        /// List of device type variants currently defined by the DTM.
        /// </summary>
        IDeviceTypeVariantFdt1[] Fdt12XDeviceTypeVariants
        {
            get;
        }

        /// <summary>
        /// The DTM's ProgId, receivable from the DTM catalog or from XML device type information.
        /// </summary>
        string DtmProgId
        {
            get;
        }

        /// <summary>
        /// Contains current DeviceRevision incremented by HardwareRevision incremented by FirmwareRevision.
        /// </summary>
        int IDVersion
        {
            get;
        }

        /// <summary>
        /// DTMs XML device type information or null.
        /// </summary>
        string XmlDeviceTypeInfo
        {
            get;
        }

        /// <summary>
        /// Name of the DTM's icon file.
        /// </summary>
        string Icon
        {
            get;
        }

        /// <summary>
        /// Collection of DTMs bitmaps.
        /// </summary>
        BitmapCollection DeviceBitmaps
        {
            get;
        }
        #endregion
    }
}
