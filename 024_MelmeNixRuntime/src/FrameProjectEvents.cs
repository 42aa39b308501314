using System;

namespace MelmeNix.Runtime
{
    /// <summary>Event handling for IFrameProject instances.</summary>
    public class FrameProjectEvents : BaseEvents, IFrameProjectEvents
    {
        /// <summary>Provides event notification when the the Frame Project instance is not required anymore.</summary>
        /// <remarks>At this event the connections to the DTM (ActiveX) and the Topology must be closed.</remarks>
        public event DisposedEventHandler Disposed;

        /// <summary>Provides event notification when the Frame Project instance performs a long loasting task and has progress to report.</summary>
        public event ProgressEventHandler Progress;

        /// <summary>Provides event notification when the lockstatus of the Frame Project instance has changed.</summary>
        public event FrameProjectLockChangedEventHandler LockChanged;

        /// <summary>Provides event notification when some Frame Project data (e.g. Devices) has changed.</summary>
        public event FrameProjectDataChangedEventHandler DataChanged;

        /// <summary>Bubbles the Disposed event.</summary>
        /// <param name="sender">The original sender</param>
        public void OnDisposed(object sender)
        {
            // Copying the delegate to a local before the null check means a listener that
            // unsubscribes on another thread cannot cause a NullReferenceException between check
            // and call. A handler removed after the copy may still be called once.
            DisposedEventHandler eventReference = Disposed;
            if (eventReference == null)
                return;

            // An exception from a listener is logged and swallowed, so it never reaches the code
            // raising the event. With several listeners, one that throws stops the listeners after
            // it in the invocation list from being called.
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

        /// <summary>Bubbles a lock event.</summary>
        /// <param name="sender">The original sender</param>
        /// <param name="locked">Lockstate</param>
        /// <param name="lockedByUser">The information about the user by which the data was locked</param>
        public void OnLockChanged(object sender, bool locked, UserInformation lockedByUser)
        {
            // This uses the same copy-then-invoke pattern. lockedByUser is passed on as given,
            // also when locked is false.
            FrameProjectLockChangedEventHandler eventReference = LockChanged;
            if (eventReference == null)
                return;

            try
            {
                eventReference(sender, locked, lockedByUser);
            }
            catch (Exception ex)
            {
                MelmeNix.Runtime.BaseEvents.LogException(ex);
            }
        }

        /// <summary>Bubbles a data changed event.</summary>
        /// <param name="sender">The original sender</param>
        public void OnDataChanged(object sender)
        {
            FrameProjectDataChangedEventHandler eventReference = DataChanged;
            if (eventReference == null)
                return;

            try
            {
                eventReference(sender);
            }
            catch (Exception ex)
            {
                MelmeNix.Runtime.BaseEvents.LogException(ex);
            }
        }
    }
}
