namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event CustomAttributeRemoved.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="attributeName">Specifies the name of the custom attribute being removed.</param>
   public delegate void CustomAttributeRemovedEventHandler(object sender, string attributeName);
}
