// Stand-in for the FDT 2 common components: classification of a device (flow, pressure, ...).
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DeviceClassification : FdtDatatype<DeviceClassification>
    {
        public enum ClassificationId
        {
            Actuator, AnalogCombinedIO, AnalogInput, AnalogOutput, Analyser, Angle, AxisControl, CircuitBreaker,
            CombinedButtonsAndLights, CombinedInputOutput, CommunicationAdapter, Contactor, ControlValve, Controller,
            Converter, Density, DigitalCombinedIO, DigitalInput, DigitalOutput, Display, DistanceOrPositionPresence,
            DistributionPanel, Drive, DtmSpecific, Electrical, ElectrochemicalAnalyser, Encoder, Flow, Gateway,
            GeneralInput, GeneralOutput, HMI, Joystick, Keypad, Level, LimitSwitch, Motor, MotorControlCenter, NC_RC,
            OperatorStation, Other, PilotLight, Positioner, PowerMonitoring, Pressure, ProgrammableController,
            ProtectionStarter, PushButton, Quality, Radiation, Recorder, Relay, RemoteIO, Scanner, SoftStarter,
            SpeedDrive, SpeedOrRotaryFrequency, StackLight, Switchboard, Temperature, Timer, Universal, Valve, WeightMass,

            // the classification the FDT1-from-2 interop removes from an FDT 2 type (FDT specific, no device kind)
            FDT
        }

        /// <summary>The automation domain a classification id belongs to.</summary>
        public enum ClassificationDomainId
        {
            ProcessAutomation,
            FactoryAutomation,
            Common
        }

        public DeviceClassification()
        {
        }

        public DeviceClassification(ClassificationId id)
        {
            Id = id;
        }

        [DataMember]
        public ClassificationId Id { get; set; }

        /// <summary>FDT 3: the domain the classification id belongs to.</summary>
        [DataMember]
        public ClassificationDomainId DomainId { get; set; }
    }
}
