namespace MelmeNix.Runtime
{
   /// <summary>
   /// Indicates the specific communication error.
   /// </summary>
   public enum CommunicationErrorEnum
   {
      /// <summary>
      /// Matching request has been aborted.
      /// </summary>
      abort,
              
      /// <summary>
      /// The DTM is currently busy, and the requested service cannot be executed.
      /// </summary>
      busy,

      /// <summary>
      /// The specified CommunicationReference is invalid.
      /// </summary>
      invalidCommunicationReference,

      /// <summary>
      /// There is no connection to the device.
      /// </summary>
      noConnection,

      /// <summary>
      /// No more parallel services are supported.
      /// </summary>
      noParallelServices,

      /// <summary>
      /// No message, that could be fetched, is currently in the queue.
      /// </summary>
      noPendingRequest,

      /// <summary>
      /// Unspecified error, caused by the operation.
      /// If an unknown error code will be received, then the application should create an appropriate error message.
      /// </summary>
      unknownError,

      /// <summary>
      /// Operation has been timed out.
      /// </summary>
      timeout,

      /// <summary>
      /// Dtm specific error was detected
      /// </summary>
      dtmSpecific,

      /// <summary>
      /// Service failed, because the underlying protocol/communication system does not provide the necessary feature.
      /// </summary>
      notSupportedFeature,

      /// <summary>
      /// Service failed, when a stub sequence exceeded the maximum allowed time.
      /// </summary>
      sequenceTimeExpired
   }
}
