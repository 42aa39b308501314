namespace MelmeNix.Runtime
{
    /// <summary>
    /// Events of a frame project.
    /// </summary>
    public interface IFrameProjectEvents
    {
        /// <summary>
        /// Raised when the project is disposed; handlers must not use the project's DTM list or
        /// topology afterwards.
        /// </summary>
        event DisposedEventHandler Disposed;
        event ProgressEventHandler Progress;
        event FrameProjectLockChangedEventHandler LockChanged;
        event FrameProjectDataChangedEventHandler DataChanged;
    }
}
