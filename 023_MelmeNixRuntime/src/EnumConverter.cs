/*
 * Converts the runtime's own DTM enums to and from the matching Fdt.Dtm enums, one switch per
 * direction or kind. The category and type conversions are inverses over the same five members.
 * Both throw NotSupportedException, with a message taken from the WinStrings resources, for any
 * value they do not map. The classification conversion only goes one way and returns null instead
 * of throwing for an unmapped value. No state is kept, so the methods can be called in any order.
 */
#region Using directives

using System;
using MelmeNix.Runtime.Resources; 
using WinStrings = MelmeNix.DtmRuntime.Fdt1.Resources.RuntimeFrameResources;

#endregion

namespace MelmeNix.Runtime
{
  /// <summary>
  /// Holds no fields, so each result depends only on the argument passed in.
  /// </summary>
  internal static class EnumConverter
  {
    #region Converts

    #region ConvertDtmCategoryToDtmType

    /// <summary>
    /// Maps by matching each named member explicitly rather than by casting the underlying number,
    /// so the two enums may number their members differently. An integer cast into DtmCategory that
    /// is not one of the five named cases reaches the default branch.
    /// </summary>
    internal static DTMType ConvertDtmCategoryToDtmType(Fdt.Dtm.DtmCategory dtmCategory)
    {
      switch (dtmCategory)
      {
        case Fdt.Dtm.DtmCategory.Block:
          return DTMType.block;
        case Fdt.Dtm.DtmCategory.Communication:
          return DTMType.communication;
        case Fdt.Dtm.DtmCategory.Device:
          return DTMType.device;
        // The one pair whose names differ: GatewayFunction becomes gateway. The reverse mapping in
        // ConvertDtmTypeToDtmCategory must stay in step, or a round trip would change the value.
        case Fdt.Dtm.DtmCategory.GatewayFunction:
          return DTMType.gateway;
        case Fdt.Dtm.DtmCategory.Module:
          return DTMType.module;
        // Unknown categories are rejected instead of being given a fallback type, so a new
        // DtmCategory member fails loudly here until a case is added.
        default:
          throw new NotSupportedException(WinStrings.NotSupportedExceptionUnknownDtmCategory);
      }
    }

    #endregion

    #region ConvertDtmTypeToDtmCategory

    /// <summary>
    /// Inverse of ConvertDtmCategoryToDtmType: for each of the five handled members, converting to
    /// a category and back returns the same DTMType, for example gateway → GatewayFunction →
    /// gateway.
    /// </summary>
    internal static Fdt.Dtm.DtmCategory ConvertDtmTypeToDtmCategory(DTMType dtmType)
    {
      switch (dtmType)
      {
        case DTMType.block:
          return Fdt.Dtm.DtmCategory.Block;
        case DTMType.communication:
          return Fdt.Dtm.DtmCategory.Communication;
        case DTMType.device:
          return Fdt.Dtm.DtmCategory.Device;
        case DTMType.gateway:
          return Fdt.Dtm.DtmCategory.GatewayFunction;
        case DTMType.module:
          return Fdt.Dtm.DtmCategory.Module;

        // Uses its own resource message, separate from the unknown-category one, so the exception
        // text tells which direction failed.
        default:
          throw new NotSupportedException(WinStrings.NotSupportedExceptionUnknownDtmType);
      }
    }

    #endregion

    #region ConvertDtmClassificationtoClassificationId

    /// <summary>
    /// The return type is nullable because an unmatched classification yields null rather than an
    /// exception, unlike the two conversions above. Matching is by case label, so the numeric
    /// values of the two enums do not need to line up.
    /// </summary>
    internal static Fdt.Dtm.DeviceClassification.ClassificationId? ConvertDtmClassificationtoClassificationId(DTMClassification dtmClassification)
    {
      // There is no default branch; every value without a case falls out of the switch to the null
      // return at the end.
      switch(dtmClassification)
      {
        case DTMClassification.flow:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Flow;
        case DTMClassification.level:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Level;
        case DTMClassification.pressure:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Pressure;
        case DTMClassification.temperature:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Temperature;
        case DTMClassification.valve:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Valve;
        case DTMClassification.positioner:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Positioner;
        case DTMClassification.actuator:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Actuator;
        // Only the letter case differs between the two names here and in the hmi → HMI case, so a
        // rename on either side must keep these labels matched by hand.
        case DTMClassification.nc_rc:
          return Fdt.Dtm.DeviceClassification.ClassificationId.NC_RC;
        case DTMClassification.encoder:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Encoder;
        case DTMClassification.speedDrive:
          return Fdt.Dtm.DeviceClassification.ClassificationId.SpeedDrive;
        case DTMClassification.hmi:
          return Fdt.Dtm.DeviceClassification.ClassificationId.HMI;
        case DTMClassification.analogInput:
          return Fdt.Dtm.DeviceClassification.ClassificationId.AnalogInput;
        case DTMClassification.analogOutput:
          return Fdt.Dtm.DeviceClassification.ClassificationId.AnalogOutput;
        case DTMClassification.digitalInput:
          return Fdt.Dtm.DeviceClassification.ClassificationId.DigitalInput;
        case DTMClassification.digitalOutput:
          return Fdt.Dtm.DeviceClassification.ClassificationId.DigitalOutput;
        case DTMClassification.electrochemicalAnalyser:
          return Fdt.Dtm.DeviceClassification.ClassificationId.ElectrochemicalAnalyser;
        // dtmSpecific and universal are ordinary one-to-one mappings here and get no special
        // handling.
        case DTMClassification.dtmSpecific:
          return Fdt.Dtm.DeviceClassification.ClassificationId.DtmSpecific;
        case DTMClassification.universal:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Universal;
        case DTMClassification.analyser:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Analyser;
        case DTMClassification.remoteIO:
          return Fdt.Dtm.DeviceClassification.ClassificationId.RemoteIO;
        case DTMClassification.analogCombinedIO:
          return Fdt.Dtm.DeviceClassification.ClassificationId.AnalogCombinedIO;
        case DTMClassification.digitalCombinedIO:
          return Fdt.Dtm.DeviceClassification.ClassificationId.DigitalCombinedIO;
        case DTMClassification.recorder:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Recorder;
        case DTMClassification.controller:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Controller;
        case DTMClassification.angle:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Angle;
        case DTMClassification.limitSwitch:
          return Fdt.Dtm.DeviceClassification.ClassificationId.LimitSwitch;
        case DTMClassification.converter:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Converter;
        case DTMClassification.motor:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Motor;
        case DTMClassification.switchboard:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Switchboard;
        case DTMClassification.circuitBreaker:
          return Fdt.Dtm.DeviceClassification.ClassificationId.CircuitBreaker;
        case DTMClassification.powerMonitoring:
          return Fdt.Dtm.DeviceClassification.ClassificationId.PowerMonitoring;
        case DTMClassification.distributionPanel:
          return Fdt.Dtm.DeviceClassification.ClassificationId.DistributionPanel;
        case DTMClassification.contactor:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Contactor;
        case DTMClassification.protectionStarter:
          return Fdt.Dtm.DeviceClassification.ClassificationId.ProtectionStarter;
        case DTMClassification.softStarter:
          return Fdt.Dtm.DeviceClassification.ClassificationId.SoftStarter;
        case DTMClassification.drive:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Drive;
        case DTMClassification.axisControl:
          return Fdt.Dtm.DeviceClassification.ClassificationId.AxisControl;
        case DTMClassification.motorControlCenter:
          return Fdt.Dtm.DeviceClassification.ClassificationId.MotorControlCenter;
        case DTMClassification.controlValve:
          return Fdt.Dtm.DeviceClassification.ClassificationId.ControlValve;
        case DTMClassification.electrical:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Electrical;
        case DTMClassification.density:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Density;
        case DTMClassification.quality:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Quality;
        case DTMClassification.speedOrRotaryFrequency:
          return Fdt.Dtm.DeviceClassification.ClassificationId.SpeedOrRotaryFrequency;
        case DTMClassification.radiation:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Radiation;
        case DTMClassification.weightMass:
          return Fdt.Dtm.DeviceClassification.ClassificationId.WeightMass;
        case DTMClassification.distanceOrPositionPresence:
          return Fdt.Dtm.DeviceClassification.ClassificationId.DistanceOrPositionPresence;
        case DTMClassification.pushButton:
          return Fdt.Dtm.DeviceClassification.ClassificationId.PushButton;
        case DTMClassification.joystick:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Joystick;
        case DTMClassification.keypad:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Keypad;
        case DTMClassification.pilotLight:
          return Fdt.Dtm.DeviceClassification.ClassificationId.PilotLight;
        case DTMClassification.stackLight:
          return Fdt.Dtm.DeviceClassification.ClassificationId.StackLight;
        case DTMClassification.display:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Display;
        case DTMClassification.combinedButtonsAndLights:
          return Fdt.Dtm.DeviceClassification.ClassificationId.CombinedButtonsAndLights;
        case DTMClassification.operatorStation:
          return Fdt.Dtm.DeviceClassification.ClassificationId.OperatorStation;
        case DTMClassification.generalInput:
          return Fdt.Dtm.DeviceClassification.ClassificationId.GeneralInput;
        case DTMClassification.generalOutput:
          return Fdt.Dtm.DeviceClassification.ClassificationId.GeneralOutput;
        case DTMClassification.combinedInputOutput:
          return Fdt.Dtm.DeviceClassification.ClassificationId.CombinedInputOutput;
        case DTMClassification.relay:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Relay;
        case DTMClassification.timer:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Timer;
        case DTMClassification.scanner:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Scanner;
        case DTMClassification.programmableController:
          return Fdt.Dtm.DeviceClassification.ClassificationId.ProgrammableController;
        case DTMClassification.communicationAdapter:
          return Fdt.Dtm.DeviceClassification.ClassificationId.CommunicationAdapter;
        // This is the classification gateway, a member of a different enum from DTMType.gateway.
        // It maps to ClassificationId.Gateway, while the DTMType member maps to
        // DtmCategory.GatewayFunction.
        case DTMClassification.gateway:
          return Fdt.Dtm.DeviceClassification.ClassificationId.Gateway;
      }

      // Callers must check for null. A DTMClassification member added without a case above
      // silently produces null here rather than an exception.
      return null;
    }

    #endregion

    #endregion
  }
}
