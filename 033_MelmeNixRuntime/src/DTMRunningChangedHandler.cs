namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMRunningChanged.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="newDtmCount">Specifies the new number of running DTMs.</param>
   public delegate void DTMRunningChangedHandler(object sender, int newDtmCount);
}
