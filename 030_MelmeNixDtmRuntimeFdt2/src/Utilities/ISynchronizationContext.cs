using System;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Runs actions on the caller's user interface thread.
    /// </summary>
    internal interface ISynchronizationContext
    {
        /// <summary>True on the user interface thread itself.</summary>
        bool HasAccess { get; }

        /// <summary>Queues the action to the user interface thread and returns at once.</summary>
        void Post(Action action);

        /// <summary>Runs the action on the user interface thread and waits for it.</summary>
        void Send(Action action);
    }
}
