namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event FrameProjectDataChanged.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   public delegate void FrameProjectDataChangedEventHandler(object sender) ;
}
