/*
 * Declares an interface exposing activity flags, a last access time, a disposal request with a
 * forced flag, and an active-state change event.
 */
using System;

namespace MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement
{
    internal delegate void ActiveStateChangedEvent(object sender, ActiveStateChangedArguments args);

    internal interface IDtmLifeTime
    {
        bool IsActive { get; }
        bool HasActiveParent { get; }
        bool HasActiveChild { get; }
        DateTime LastAccessUtcTime { get; }

        void DisposeRequest(bool forced);

        event ActiveStateChangedEvent ActiveStateChanged;
    }
}
