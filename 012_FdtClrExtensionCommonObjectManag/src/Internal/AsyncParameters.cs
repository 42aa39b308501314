/*
 * Holds a completion callback, a progress delegate typed only as Delegate, and the caller's state
 * object together as one settable bundle.
 */
using System;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal
{
    internal class AsyncParameters
    {
        public AsyncCallback Callback { get; set; }
        public Delegate Progress { get; set; }
        public object AsyncState { get; set; }
    }
}
