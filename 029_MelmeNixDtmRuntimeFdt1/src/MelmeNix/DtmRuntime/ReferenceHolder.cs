using System;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// Holds a reference on a DTM container (registered with one of its referencers) until it is disposed.
    /// </summary>
    internal sealed class ReferenceHolder : IDisposable
    {
        private readonly Referencer _referencer;
        private Guid _token;

        public ReferenceHolder(Referencer referencer, object owner, string description)
        {
            _referencer = referencer ?? throw new ArgumentNullException(nameof(referencer));
            _token = referencer.Register(owner, description);
        }

        public void Dispose()
        {
            if (_token != Guid.Empty)
            {
                _referencer.Unregister(_token);
                _token = Guid.Empty;
            }
        }
    }
}
