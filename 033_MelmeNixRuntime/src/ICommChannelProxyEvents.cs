namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represent custom events that Communication Channel DTM raises.
   /// </summary>
   public interface ICommChannelProxyEvents
   {
      /// <summary>
      /// Occurs, when any change, that could influence current network topology has been made to definition of functions or available functions of Communication Channel DTM direct child DTMs.
      /// </summary>
      /// <remarks>
      /// The <see cref="DTMChannelFunctionChangedEventHandler"/> event is called when a device within the current project is removed or its name is changed.
      /// </remarks>
      event DTMChannelFunctionChangedEventHandler DTMChannelFunctionChanged;
   }
}
