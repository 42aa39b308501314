using System;
using System.Collections.Generic;
using AppDomainExtension.Carriers.AsyncResult;

namespace AppDomainExtension.Marshaller
{
    /// <summary>
    /// Base for the marshaller of one object. Each read of a facet builds a new marshaller, so the
    /// IAsyncResult of each asynchronous call is kept for the whole domain until the call is
    /// ended; any marshaller of the object can end or cancel it.
    /// </summary>
    /// <typeparam name="T">The interface the marshaller offers.</typeparam>
    internal abstract class MarshallerBase<T> : MarshallerBase where T : class
    {
        private static readonly Dictionary<Guid, IAsyncResult> _asyncResults = AsyncResultTable.AsyncResults;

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

    /// <summary>
    /// The asynchronous calls of all marshallers of this domain, by the id of their carrier.
    /// </summary>
    internal static class AsyncResultTable
    {
        internal static readonly Dictionary<Guid, IAsyncResult> AsyncResults = new Dictionary<Guid, IAsyncResult>();
    }
}
