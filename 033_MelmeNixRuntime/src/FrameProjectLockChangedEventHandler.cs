namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event FrameProjectLockChanged.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="locked">Indicates what the DTM Lock state is changed to.</param>
   /// <param name="lockedByUser">Represents user who has locked or unlocked the container.</param>
   /// <remarks>This event is raised to get information that lock of the frame container has changed.
   /// </remarks>
   public delegate void FrameProjectLockChangedEventHandler(object sender, bool locked, UserInformation lockedByUser);
}
