using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A device type of the catalog that fits a found (scanned) device, with how well it fits.
    /// </summary>
    public abstract class MatchingDeviceResult
    {
        /// <summary>The support level value of a catalog entry that is recommended for the device.</summary>
        public const string ResultRatingTypeRecommended = "recommended";

        protected MatchingDeviceResult(ResultRatingEnum resultRating, IDeviceIdentificationEntry deviceIdentification)
        {
            ResultRating = resultRating;
            DeviceIdentification = deviceIdentification;
        }

        public ResultRatingEnum ResultRating { get; private set; }

        /// <summary>The catalog's device identification that fits (null when none does).</summary>
        public IDeviceIdentificationEntry DeviceIdentification { get; private set; }

        /// <summary>The device type of the fitting identification (null when none fits).</summary>
        public IDeviceTypeInfoEntry DeviceType
        {
            get { return DeviceIdentification != null ? DeviceIdentification.DeviceTypes : null; }
        }
    }

    /// <summary>Result of matching FDT 1.2 scan identification against the catalog.</summary>
    public class MatchingDeviceResultFdt1 : MatchingDeviceResult
    {
        public MatchingDeviceResultFdt1(ResultRatingEnum resultRating, IGeneralDeviceIdentificationInfo scanIdentification, IDeviceIdentificationEntry deviceIdentification)
            : base(resultRating, deviceIdentification)
        {
            ScanIdentification = scanIdentification;
        }

        public IGeneralDeviceIdentificationInfo ScanIdentification { get; private set; }
    }

    /// <summary>Result of matching FDT 2 scan information against the catalog.</summary>
    public class Fdt2MatchingDeviceResult : MatchingDeviceResult
    {
        public Fdt2MatchingDeviceResult(Fdt.Dtm.DeviceIdentMatchResult matchResult, Fdt.Dtm.DeviceScanInfo scanInfo, Fdt.Dtm.DeviceIdentInfo deviceIdentInfo, IDeviceIdentificationEntry deviceIdentification)
            : base(matchResult != null && matchResult.MatchLevel != Fdt.Dtm.MatchLevel.NotMatched ? ResultRatingEnum.Recommended : ResultRatingEnum.Unsuitable, deviceIdentification)
        {
            MatchResult = matchResult;
            ScanInfo = scanInfo;
            DeviceIdentInfo = deviceIdentInfo;
        }

        public Fdt.Dtm.DeviceIdentMatchResult MatchResult { get; private set; }

        public Fdt.Dtm.DeviceScanInfo ScanInfo { get; private set; }

        public Fdt.Dtm.DeviceIdentInfo DeviceIdentInfo { get; private set; }
    }
}
