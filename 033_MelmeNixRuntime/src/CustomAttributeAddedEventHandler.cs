namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event CustomAttributeAdded.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="attributeName">Specifies the name of custom attribute that was added.</param>
   public delegate void CustomAttributeAddedEventHandler(object sender, string attributeName);
}
