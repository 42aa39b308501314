namespace MelmeNix.Runtime
{
    /// <summary>
    /// Events of the frame.
    /// </summary>
    public interface IRuntimeFrameEvents
    {
        /// <summary>
        /// Disposal and progress notifications of the frame itself.
        /// </summary>
        event DisposedEventHandler Disposed;
        event ProgressEventHandler Progress;
    }
}
