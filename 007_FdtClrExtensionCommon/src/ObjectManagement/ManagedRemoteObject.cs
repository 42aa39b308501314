using System;
using Fdt.ClrExtension.Common.Messages;

namespace Fdt.ClrExtension.Common.ObjectManagement
{
    /// <summary>
    /// The table entry of a proxy to an object on the other side. The proxy is held weakly: once
    /// nothing on this side uses it, the collector tells the other side to release the object.
    /// </summary>
    internal class ManagedRemoteObject : ManagedObject
    {
        private readonly WeakReference _proxy;

        public ManagedRemoteObject(ObjectReference reference, object proxy)
            : base(reference)
        {
            _proxy = new WeakReference(proxy);
        }

        public bool IsAlive
        {
            get { return _proxy.IsAlive; }
        }

        public override object GetObject()
        {
            return _proxy.Target;
        }
    }
}
