using System;
using System.Collections.Generic;
using AppDomainExtension.Carriers.AsyncResult;

namespace AppDomainExtension.Marshaller
{
    /// <summary>
    /// Base for the marshaller of one object: it keeps the object and the IAsyncResult of each
    /// asynchronous call started on it until the call is ended.
    /// </summary>
    /// <typeparam name="T">The interface the marshaller offers.</typeparam>
    internal abstract class MarshallerBase<T> : MarshallerBase where T : class
    {
        private readonly Dictionary<Guid, IAsyncResult> _asyncResults = new Dictionary<Guid, IAsyncResult>();

        protected MarshallerBase(T realObject)
        {
            RealObject = realObject;
        }

        /// <summary>
        /// The object in this domain.
        /// </summary>
        protected T RealObject { get; private set; }

        /// <summary>
        /// Records the IAsyncResult of a started call and returns the carrier that identifies it in
        /// the calling domain.
        /// </summary>
        protected CalleAsyncResultCarrier AddAsyncResult(IAsyncResult asyncResult)
        {
            var id = Guid.NewGuid();
            lock (_asyncResults)
            {
                _asyncResults.Add(id, asyncResult);
            }
            return new CalleAsyncResultCarrier(id);
        }

        /// <summary>
        /// Finds the IAsyncResult a carrier stands for; the End call takes it out of the record.
        /// </summary>
        protected IAsyncResult GetAsyncResult(CalleAsyncResultCarrier carrier, bool remove)
        {
            lock (_asyncResults)
            {
                IAsyncResult asyncResult;
                if (!_asyncResults.TryGetValue(carrier.Id, out asyncResult))
                {
                    throw new ArgumentException("The async result was not created by this object or has already been ended.", "carrier");
                }
                if (remove)
                {
                    _asyncResults.Remove(carrier.Id);
                }
                return asyncResult;
            }
        }
    }
}
