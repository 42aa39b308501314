/*
 * Exposes a string-keyed dictionary of data subsets by forwarding each member to the wrapped
 * dictionary through a call interactor. The inherited InfrastructureService creates that
 * interactor anew for every call. Callers reach the wrapped object only via MethodCall:
 * enumeration, adds, removes, lookups, and the indexer, whose getter goes through a private
 * helper. The class declares no events, so the event hook overrides stay empty.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Fdt.Frame.Storage;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors
{
    internal class DataSubsetDictionaryInteractor : Interactor<IDataSubsetDictionary>, IDataSubsetDictionary
    {
        #region Methods

        /// <summary>
        /// Enumeration also goes through MethodCall. The cast to the generic IEnumerable binds the
        /// wrapped object's KeyValuePair enumerator rather than a non-generic one.
        /// </summary>
        public IEnumerator<KeyValuePair<String, IDataSubset>> GetEnumerator()
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(((IEnumerable<KeyValuePair<string, IDataSubset>>)this.WrappedObject).GetEnumerator);
        }

        /// <summary>
        /// The non-generic form returns the same generic enumerator. This works because
        /// IEnumerator&lt;T&gt; derives from IEnumerator, so both forms enumerate identically.
        /// </summary>
        IEnumerator IEnumerable.GetEnumerator()
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(((IEnumerable<KeyValuePair<string, IDataSubset>>)this.WrappedObject).GetEnumerator);
        }

        /// <summary>
        /// The returned subset is whatever MethodCall hands back from the wrapped Add. Key and data
        /// are passed through unchanged.
        /// </summary>
        public IDataSubset Add(string key, byte[] data)
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(this.WrappedObject.Add, key, data);
        }

        /// <summary>
        /// Follows the same path as the two-argument Add, with the descriptor forwarded as a third
        /// argument. Which wrapped Add overload is bound depends on the delegate type that
        /// MethodCall expects.
        /// </summary>
        public IDataSubset Add(string key, byte[] data, string descriptor)
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(this.WrappedObject.Add, key, data, descriptor);
        }

        public bool Remove(String key)
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(this.WrappedObject.Remove, key);
        }

        public void Clear()
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall(this.WrappedObject.Clear);
        }

        public bool ContainsKey(String key)
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(this.WrappedObject.ContainsKey, key);
        }

        public bool TryGetValue(string key, out IDataSubset dataSubset)
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            // MethodCall takes the out parameter, so dataSubset is assigned by the wrapped
            // TryGetValue before the bool is returned.
            return synchronousCallInteractor.MethodCall(this.WrappedObject.TryGetValue, key, out dataSubset);
        }

        #endregion

        #region Indexers

        public IDataSubset this[string key]
        {
            get
            {
                // Like the other members, the indexer reads the wrapped dictionary through a call
                // interactor, which also wraps the returned subset. Wrapping the result keeps callers
                // from holding the raw subset, so later reads and writes on it still pass through the
                // interaction service.
                ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
                return synchronousCallInteractor.MethodCall(this.GetWrappedItem, key);
            }
        }

        /// <summary>
        /// An indexer cannot be passed as a method group, so this helper gives MethodCall a method
        /// to call for the read. Whatever the wrapped indexer does for a missing key happens here.
        /// </summary>
        private IDataSubset GetWrappedItem(string key)
        {
            return this.WrappedObject[key];
        }

        #endregion

        #region Event Methods

        /// <summary>
        /// Left empty because the class declares no events, so there is nothing to relay from the
        /// wrapped dictionary.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }

        #endregion
    }
}
