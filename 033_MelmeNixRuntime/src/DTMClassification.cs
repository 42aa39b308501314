namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents the device type classification of a DTM.
   /// </summary>
   public enum DTMClassification
   {
      /// <summary>
      /// No assignment of the definition classes for device DTMs.
      /// </summary>
      none = 0,

      /// <summary>
      /// DTM is related to the flow device type.
      /// </summary>	
      flow = 1,
        	
      /// <summary>
      /// DTM is related to the level device type.
      /// </summary>	
      level = 2,

      /// <summary>
      /// DTM is related to the pressure device type.
      /// </summary>	
      pressure = 3,

      /// <summary>
      /// DTM is related to the temperature device type.
      /// </summary>	
      temperature = 4,
        	
      /// <summary>
      /// DTM is related to the valve device type.
      /// </summary>
      valve = 5,

      /// <summary>
      /// DTM is related to the positioner device type.
      /// </summary>	
      positioner = 6,

      /// <summary>
      /// DTM is related to the actuator device type.
      /// </summary>	
      actuator = 7,

      /// <summary>
      /// DTM is related to the nc_rc device type.
      /// </summary>	
      nc_rc = 8,

      /// <summary>
      /// DTM is related to the encoder device type.
      /// </summary>	
      encoder = 9,

      /// <summary>
      /// DTM is related to the speedDrive device type.
      /// </summary>	
      speedDrive = 10,

      /// <summary>
      /// DTM is related to the hmi device type.
      /// </summary>	
      hmi = 11,
        	
      /// <summary>
      /// DTM is related to the analogInput device type.
      /// </summary>	
      analogInput = 12,
        	
      /// <summary>
      /// DTM is related to the analogOutput device type.
      /// </summary>	
      analogOutput = 13,

      /// <summary>
      /// DTM is related to the digitalInput device type.
      /// </summary>	
      digitalInput = 14,

      /// <summary>
      /// DTM is related to the digitalOutput device type.
      /// </summary>	
      digitalOutput = 15,

      /// <summary>
      /// DTM is related to the electrochemicalAnalyser device type.
      /// </summary>	
      electrochemicalAnalyser = 16,

      /// <summary>
      /// DTM is related to the dtmSpecific device type.
      /// </summary>	
      dtmSpecific = 17,

      /// <summary>
      /// DTM is related to the notSpecified device type.
      /// </summary>	
      notSpecified = 18,

      // new values since FDT specification version 1.1.0

      /// <summary>
      /// DTM is related to the universal device type.
      /// </summary>	
      universal = 19,

      /// <summary>
      /// DTM is related to the analyser device type.
      /// </summary>	
      analyser = 20,

      /// <summary>
      /// DTM is related to the remoteIO device type.
      /// </summary>	
      remoteIO = 21,

      /// <summary>
      /// DTM is related to the analogIO device type.
      /// </summary>	
      analogIO = 22,

      /// <summary>
      /// DTM is related to the digitalIO device type.
      /// </summary>	
      digitalIO = 23,

      /// <summary>
      /// DTM is related to the recorder device type.
      /// </summary>	
      recorder = 24,

      /// <summary>
      /// DTM is related to the controller device type.
      /// </summary>	
      controller = 25,

      /// <summary>
      /// DTM is related to the density device type.
      /// </summary>	
      density = 26,

      /// <summary>
      /// DTM is related to the angle device type.
      /// </summary>	
      angle = 27,

      /// <summary>
      /// DTM is related to the distance device type.
      /// </summary>	
      distance = 28,

      /// <summary>
      /// DTM is related to the limitSwitch device type.
      /// </summary>	
      limitSwitch = 29,

      /// <summary>
      /// DTM is related to the converter device type.
      /// </summary>	
      converter = 30,

      /// <summary>
      /// DTM is related to the motor device type.
      /// </summary>	
      motor = 31,

      // new values since FDT specification version 1.2.0

      /// <summary>
      /// DTM is related to the switchboard device type.
      /// </summary>	
      switchboard = 32,

      /// <summary>
      /// DTM is related to the circuitBreaker device type.
      /// </summary>	
      circuitBreaker = 33,

      /// <summary>
      /// DTM is related to the powerMonitoring device type.
      /// </summary>	
      powerMonitoring = 34,

      /// <summary>
      /// DTM is related to the distributionPanel device type.
      /// </summary>	
      distributionPanel = 35,

      /// <summary>
      /// DTM is related to the contactor device type.
      /// </summary>	
      contactor = 36,

      /// <summary>
      /// DTM is related to the protectionStarter device type.
      /// </summary>	
      protectionStarter = 37,

      /// <summary>
      /// DTM is related to the softStarter device type.
      /// </summary>	
      softStarter = 38,

      /// <summary>
      /// DTM is related to the drive device type.
      /// </summary>	
      drive = 39,

      /// <summary>
      /// DTM is related to the axisControl device type.
      /// </summary>	
      axisControl = 40,

      /// <summary>
      /// DTM is related to the motorControlCenter device type.
      /// </summary>	
      motorControlCenter = 41,

      /// <summary>
      /// DTM is related to the controlValve device type.
      /// </summary>	
      controlValve = 42,

      /// <summary>
      /// DTM is related to the electrical device type.
      /// </summary>	
      electrical = 43,

      /// <summary>
      /// DTM is related to the quality device type.
      /// </summary>	
      quality = 44,

      /// <summary>
      /// DTM is related to the speedOrRotaryFrequency device type.
      /// </summary>	
      speedOrRotaryFrequency = 45,

      /// <summary>
      /// DTM is related to the radiation device type.
      /// </summary>	
      radiation = 46,

      /// <summary>
      /// DTM is related to the weightMass device type.
      /// </summary>	
      weightMass = 47,

      /// <summary>
      /// DTM is related to the distanceOrPositionPresence device type.
      /// </summary>	
      distanceOrPositionPresence = 48,

      /// <summary>
      /// DTM is related to the pushButton device type.
      /// </summary>	
      pushButton = 49,

      /// <summary>
      /// DTM is related to the joystick device type.
      /// </summary>	
      joystick = 50,

      /// <summary>
      /// DTM is related to the keypad device type.
      /// </summary>	
      keypad = 51,

      /// <summary>
      /// DTM is related to the pilotLight device type.
      /// </summary>	
      pilotLight = 52,

      /// <summary>
      /// DTM is related to the stackLight device type.
      /// </summary>	
      stackLight = 53,

      /// <summary>
      /// DTM is related to the display device type.
      /// </summary>	
      display = 54,

      /// <summary>
      /// DTM is related to the combinedButtonsAndLights device type.
      /// </summary>	
      combinedButtonsAndLights = 55,

      /// <summary>
      /// DTM is related to the operatorStation device type.
      /// </summary>	
      operatorStation = 56,

      /// <summary>
      /// DTM is related to the generalInput device type.
      /// </summary>	
      generalInput = 57,

      /// <summary>
      /// DTM is related to the generalOutput device type.
      /// </summary>	
      generalOutput = 58,

      /// <summary>
      /// DTM is related to the combinedInputOutput device type.
      /// </summary>	
      combinedInputOutput = 59,

      /// <summary>
      /// DTM is related to the relay device type.
      /// </summary>	
      relay = 60,

      /// <summary>
      /// DTM is related to the timer device type.
      /// </summary>	
      timer = 61,

      /// <summary>
      /// DTM is related to the scanner device type.
      /// </summary>	
      scanner = 62,

      /// <summary>
      /// DTM is related to the programmableController device type.
      /// </summary>	
      programmableController = 63,

      /// <summary>
      /// DTM is related to the analogCombinedIO device type.
      /// </summary>	
      analogCombinedIO = 64,

      /// <summary>
      /// DTM is related to the digitalCombinedIO device type.
      /// </summary>	
      digitalCombinedIO = 65,

      /// <summary>
      /// DTM is related to the communicationAdapter device type.
      /// </summary>	
      communicationAdapter = 66,

      /// <summary>
      /// DTM is related to the gateway device type.
      /// </summary>	
      gateway = 67,

      // The same values under the names the runtime's files use.
      UNKNOWN = none,

      // The same value under the names the FDT 1.2 runtime uses.
      DTMClsUnknown = none,
      Unknown = none
   }
}
