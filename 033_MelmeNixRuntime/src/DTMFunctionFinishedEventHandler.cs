using Fdt.Dtm.Functions;

namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMFunctionFinished.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmSystemTag">Specifies the system tag of the DTM that sent the event.</param>
   /// <param name="functionId">Specifies the identifier of the finished function.</param>
   /// <param name="success">Specifies whether the function was successful, or unsuccessful.</param>
   /// <param name="functionResult">Result of the function.</param>
   public delegate void DTMFunctionFinishedEventHandler(object sender, string dtmSystemTag, string functionId, bool success, FunctionResult functionResult);
}
