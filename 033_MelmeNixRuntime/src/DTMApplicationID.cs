using System;

namespace MelmeNix.Runtime
{
   /// <summary>
   /// A DTM has to support these FDT Application Id-s,
   /// that a DTM provides when a function call is made.
   /// </summary>
   public enum DTMApplicationID
   {
      /// <summary>
      /// Offline data configuration 
      /// </summary>
      OfflineParameterize,

      /// <summary>
      /// Online data configuration.
      /// </summary>
      OnlineParameterize,
            
      /// <summary>
      /// Device configuration.
      /// </summary>
      Configuration,

      /// <summary>
      /// Device status information observing.
      /// </summary>
      Observe,

      /// <summary>
      /// Device diagnostic.
      /// </summary>
      Diagnosis,

      /// <summary>
      /// Comparison of parameters in the DTM between offline and online data.
      /// </summary>
      OfflineCompare,

      /// <summary>
      /// Comparison between the actual device data in device and the data contained in the engineering tool.
      /// </summary>
      OnlineCompare,

      /// <summary>
      /// Accessing of DTM audit trail history data.
      /// </summary>
      AuditTrail,

      /// <summary>
      /// Forcing I / O status.
      /// </summary>
      Force,

      /// <summary>
      /// Delta adjustment of data.
      /// </summary>
      AdjustSetValue,

      /// <summary>
      /// Updating of firmware data  in a device.
      /// </summary>
      AssetManagement,
                  
      /// <summary>
      /// Addressing,.
      /// </summary>
      Management,

      /// <summary>
      /// Assign network parameters devices.
      /// </summary>
      NetworkManagement,

      /// <summary>
      /// Activating blinking,or any other device identification method.
      /// </summary>
      Identify,
                  
      /// <summary>
      /// Calibration .
      /// </summary>
      Calibration,

      /// <summary>
      /// Main operating table.
      /// </summary>
      MainOperation
   }
}
