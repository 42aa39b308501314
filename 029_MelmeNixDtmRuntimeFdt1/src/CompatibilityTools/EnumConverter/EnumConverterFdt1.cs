/*
 * Translates an FDT1 DTM classification into a device classification id through a single switch on
 * the enum value. Each listed member is returned as the ClassificationId member of the same name,
 * and every other value yields null. The class holds no state, so calls are independent and can
 * run in any order. Callers must handle the null result, which is how this code signals that no
 * unambiguous device classification exists for the given value.
 */
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.EnumConverter
{
   /// <summary>
   /// Converts FDT1 DTM classifications to device classifications.
   /// </summary>
   internal static class EnumConverterFdt1
   {
      /// <summary>
      /// Maps a DTM classification to a device classification
      /// </summary>
      /// <param name="classification">Classification of the DTM</param>
      /// <returns>DeviceClassification (if classification is unambiguously)</returns>
      public static Fdt.Dtm.DeviceClassification.ClassificationId? ConvertDtmClassificationtoClassificationId(DTMClassification classification)
      {
         // Each case returns immediately, so nothing falls through and the matching label alone
         // decides the result. Because C# forbids duplicate case labels, each DTMClassification
         // value reaches at most one return. A value named in no case, including an integer cast
         // to the enum that matches no member, leaves the switch and reaches the null return.
         switch (classification)
         {
            // The plain classification members come first, down to Weight, and map name for name,
            // so Accessories becomes ClassificationId.Accessories. A new member in either enum
            // needs its own case here, or it maps to null.
            case DTMClassification.Accessories: return Fdt.Dtm.DeviceClassification.ClassificationId.Accessories;
            case DTMClassification.ActuatingDevices: return Fdt.Dtm.DeviceClassification.ClassificationId.ActuatingDevices;
            case DTMClassification.Alarm: return Fdt.Dtm.DeviceClassification.ClassificationId.Alarm;
            case DTMClassification.AnalyticDevices: return Fdt.Dtm.DeviceClassification.ClassificationId.AnalyticDevices;
            case DTMClassification.ArmouredCable: return Fdt.Dtm.DeviceClassification.ClassificationId.ArmouredCable;
            case DTMClassification.Controller: return Fdt.Dtm.DeviceClassification.ClassificationId.Controller;
            case DTMClassification.Drive: return Fdt.Dtm.DeviceClassification.ClassificationId.Drive;
            case DTMClassification.DriveRamp: return Fdt.Dtm.DeviceClassification.ClassificationId.DriveRamp;
            case DTMClassification.Duplex: return Fdt.Dtm.DeviceClassification.ClassificationId.Duplex;
            case DTMClassification.EnergyTransfer: return Fdt.Dtm.DeviceClassification.ClassificationId.EnergyTransfer;
            case DTMClassification.Environmental: return Fdt.Dtm.DeviceClassification.ClassificationId.Environmental;
            case DTMClassification.Gateway: return Fdt.Dtm.DeviceClassification.ClassificationId.Gateway;
            case DTMClassification.Information: return Fdt.Dtm.DeviceClassification.ClassificationId.Information;
            case DTMClassification.Line: return Fdt.Dtm.DeviceClassification.ClassificationId.Line;
            case DTMClassification.Media: return Fdt.Dtm.DeviceClassification.ClassificationId.Media;
            case DTMClassification.Nut: return Fdt.Dtm.DeviceClassification.ClassificationId.Nut;
            case DTMClassification.OEMDevice: return Fdt.Dtm.DeviceClassification.ClassificationId.OEMDevice;
            case DTMClassification.Pilot: return Fdt.Dtm.DeviceClassification.ClassificationId.Pilot;
            case DTMClassification.Pipe: return Fdt.Dtm.DeviceClassification.ClassificationId.Pipe;
            case DTMClassification.PlatformNetworkAccess: return Fdt.Dtm.DeviceClassification.ClassificationId.PlatformNetworkAccess;
            case DTMClassification.PlatformProfibus: return Fdt.Dtm.DeviceClassification.ClassificationId.PlatformProfibus;
            case DTMClassification.Plug: return Fdt.Dtm.DeviceClassification.ClassificationId.Plug;
            case DTMClassification.Positioner: return Fdt.Dtm.DeviceClassification.ClassificationId.Positioner;
            case DTMClassification.Presentation: return Fdt.Dtm.DeviceClassification.ClassificationId.Presentation;
            case DTMClassification.Pressure: return Fdt.Dtm.DeviceClassification.ClassificationId.Pressure;
            case DTMClassification.Product: return Fdt.Dtm.DeviceClassification.ClassificationId.Product;
            case DTMClassification.Profile: return Fdt.Dtm.DeviceClassification.ClassificationId.Profile;
            case DTMClassification.Richtscheit: return Fdt.Dtm.DeviceClassification.ClassificationId.Richtscheit;
            case DTMClassification.SensorProperties: return Fdt.Dtm.DeviceClassification.ClassificationId.SensorProperties;
            case DTMClassification.SensorsActuators: return Fdt.Dtm.DeviceClassification.ClassificationId.SensorsActuators;
            case DTMClassification.Service: return Fdt.Dtm.DeviceClassification.ClassificationId.Service;
            case DTMClassification.Signal: return Fdt.Dtm.DeviceClassification.ClassificationId.Signal;
            case DTMClassification.Simplex: return Fdt.Dtm.DeviceClassification.ClassificationId.Simplex;
            case DTMClassification.Social: return Fdt.Dtm.DeviceClassification.ClassificationId.Social;
            case DTMClassification.Stopper: return Fdt.Dtm.DeviceClassification.ClassificationId.Stopper;
            case DTMClassification.Torque: return Fdt.Dtm.DeviceClassification.ClassificationId.Torque;
            case DTMClassification.TransmissionDevices: return Fdt.Dtm.DeviceClassification.ClassificationId.TransmissionDevices;
            case DTMClassification.Valve: return Fdt.Dtm.DeviceClassification.ClassificationId.Valve;
            case DTMClassification.Vibration: return Fdt.Dtm.DeviceClassification.ClassificationId.Vibration;
            case DTMClassification.Weight: return Fdt.Dtm.DeviceClassification.ClassificationId.Weight;
            // The profile members follow and also map name for name; for example, DriveProfile
            // becomes ClassificationId.DriveProfile. They are listed in a different order from the
            // plain members above, but the order has no effect on the result, since each label
            // matches exactly one value.
            case DTMClassification.ActuatingDeviceProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.ActuatingDeviceProfile;
            case DTMClassification.DriveProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.DriveProfile;
            case DTMClassification.AnalyticDeviceProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.AnalyticDeviceProfile;
            case DTMClassification.ControllerProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.ControllerProfile;
            case DTMClassification.EncoderProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.EncoderProfile;
            case DTMClassification.EnergyTransferProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.EnergyTransferProfile;
            case DTMClassification.EnvironmentalProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.EnvironmentalProfile;
            case DTMClassification.GatewayProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.GatewayProfile;
            case DTMClassification.InformationProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.InformationProfile;
            case DTMClassification.MediaProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.MediaProfile;
            case DTMClassification.PositionerProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.PositionerProfile;
            case DTMClassification.PressureProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.PressureProfile;
            case DTMClassification.SensorProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.SensorProfile;
            case DTMClassification.SignalProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.SignalProfile;
            case DTMClassification.TorqueProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.TorqueProfile;
            case DTMClassification.TransmissionDeviceProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.TransmissionDeviceProfile;
            case DTMClassification.ValveProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.ValveProfile;
            case DTMClassification.VibrationProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.VibrationProfile;
            case DTMClassification.WeightProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.WeightProfile;
            case DTMClassification.AlarmProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.AlarmProfile;
            case DTMClassification.ServiceProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.ServiceProfile;
            case DTMClassification.PlatformProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.PlatformProfile;
            // This is the last case. Any DTMClassification member without a case in this switch is
            // not mapped and ends at the null below.
            case DTMClassification.OEMDeviceProfile: return Fdt.Dtm.DeviceClassification.ClassificationId.OEMDeviceProfile;
         }

         // Reached only when no case matched. The nullable return type lets the caller tell this
         // apart from a real classification, instead of getting a default enum value such as zero
         // that could be mistaken for a valid id.
         return null;
      }
   }
}
