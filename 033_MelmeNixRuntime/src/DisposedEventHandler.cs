namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents a method that handles the Disposed event.
    /// </summary>
    /// <param name="sender">Sender of the event.</param>
   public delegate void DisposedEventHandler(object sender);
}
