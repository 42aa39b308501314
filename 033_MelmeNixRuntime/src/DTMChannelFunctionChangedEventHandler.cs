namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMChannelFunctionChanged.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
   /// <param name="channelPath">Specifies the full path name of the information in the tree that has been removed or locally changed.</param>
   /// <remarks>
   /// This event occurs when an element within the hierarchical view of a DTM has been removed from the view or a renaming operation has been performed.
   /// </remarks>
    public delegate void DTMChannelFunctionChangedEventHandler(object sender, string dtmId, string channelPath);
}
