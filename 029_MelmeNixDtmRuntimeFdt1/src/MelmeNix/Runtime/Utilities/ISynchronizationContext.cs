using System;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Runs actions on the frame's user interface thread (the FDT 1.2 runtime's COM calls and user interfaces run there).
    /// </summary>
    internal interface ISynchronizationContext
    {
        /// <summary>True on the user interface thread itself.</summary>
        bool HasAccess { get; }

        /// <summary>Queues the action to the user interface thread and returns at once.</summary>
        void Post(Action action);

        /// <summary>Runs the action on the user interface thread and waits for it.</summary>
        void Send(Action action);

        /// <summary>True while the user interface thread may be inside a nested message loop (a modal dialog).</summary>
        bool IsPotentiallyNested();
    }
}
