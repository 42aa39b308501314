using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Provides all events of the RuntimeFrame.
    /// </summary>
    public sealed class RuntimeFrameEvents : BaseEvents, IRuntimeFrameEvents
    {
        /// <summary>Signals to the application that the GDT instance may release all resources
        /// because it is no longer in use and the application will not call any method on it anymore.</summary>
        public event DisposedEventHandler Disposed;

        /// <summary>Signals a progress in a long loasting task in the GDT instance.</summary>
        public event ProgressEventHandler Progress;

        /// <summary>
        /// Bubbles the Disposed event.
        /// </summary>
        /// <param name="sender">The original sender</param>
        public void OnDisposed(object sender)
        {
            // This uses the same pattern as the project events: the local copy guards against a
            // concurrent unsubscribe, and listener exceptions are logged and not rethrown.
            DisposedEventHandler eventReference = Disposed;
            if (eventReference == null)
                return;

            // The try wraps the whole invocation list, so a throwing listener skips the listeners
            // registered after it.
            try
            {
                eventReference(sender);
            }
            catch (Exception ex)
            {
                MelmeNix.Runtime.BaseEvents.LogException(ex);
            }
        }

        /// <summary>Bubbles the Progress event.</summary>
        /// <param name="sender">The original sender</param>
        public void OnProgress(object sender, ProgressEventArgs args)
        {
            ProgressEventHandler eventReference = Progress;
            if (eventReference == null)
                return;

            try
            {
                eventReference(sender, args);
            }
            catch (Exception ex)
            {
                MelmeNix.Runtime.BaseEvents.LogException(ex);
            }
        }
    }
}
