namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event CustomAttributeChanged.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="attributeName">Specifies the name of the changed custom attribute.</param>
   public delegate void CustomAttributeChangedEventHandler(object sender, string attributeName);
}
