namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMLockChanged.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
   /// <param name="locked">Indicates what the DTM Lock state is changed to.</param>
   /// <param name="lockedByUser">Represents user who has locked or unlocked the DTM.</param>
   public delegate void DTMLockChangedEventHandler(object sender, string dtmId, bool locked, UserInformation lockedByUser);
}
