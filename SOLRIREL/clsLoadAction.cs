/*
 * Collects the action providers to run after a project opens and hands them to the UI kernel as
 * one asynchronous action. Adding and removing providers happen under a lock on the list and
 * finish before returning. StartActions takes a snapshot under the same lock, so later
 * registrations do not change a run that has already begun.
 */
using System;
using System.Collections.Generic;

using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using SOLRIREL.General;

namespace SOLRIREL
{
    /// <summary>
    /// The actions that follow the opening of a project (e.g. the frame's automatic connect): the
    /// UI kernel runs them, in the order registered, once a project is open.
    /// </summary>
    public class clsLoadAction : IQuaneVelLoadAction
    {
        private const string CTITLE = "Projekt laden";

        /// <summary>
        /// Kept in registration order without duplicates and guarded by locking the list itself.
        /// </summary>
        private readonly List<IQuaneVelAsyncActionProvider> m_Providers = new List<IQuaneVelAsyncActionProvider>();

        public event EventHandler<QuaneVelEventActionBaseArgs> AddActionProviderEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> RemoveActionProviderEvent;

        public IAsyncResult BeginAddActionProvider(string invokeid, IQuaneVelAsyncActionProvider provider, AsyncCallback callback, object state)
        {
            lock (m_Providers)
            {
                // Adding a provider that is already present leaves the list unchanged but still
                // reports success.
                if (!m_Providers.Contains(provider)) m_Providers.Add(provider);
            }
            AddActionProviderEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, true, null));
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndAddActionProvider(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        public IAsyncResult BeginRemoveActionProvider(string invokeid, IQuaneVelAsyncActionProvider provider, AsyncCallback callback, object state)
        {
            bool res;
            lock (m_Providers)
            {
                // res is false when the provider was not registered; that value goes into both the
                // event and the result.
                res = m_Providers.Remove(provider);
            }
            RemoveActionProviderEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, res, null));
            return clsAsyncAction.Completed(res, callback, state);
        }

        public bool EndRemoveActionProvider(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        internal void StartActions(string invokeid, IQuaneVelUIKernel uikernel)
        {
            List<IQuaneVelAsyncActionProvider> providers;
            lock (m_Providers)
            {
                // The copy is taken under the lock, so the UI kernel gets a fixed list; with no
                // providers, nothing is started.
                providers = new List<IQuaneVelAsyncActionProvider>(m_Providers);
            }
            // The call passes no callback and is never ended here, so this method does not wait
            // for the actions.
            if (providers.Count > 0) uikernel.BeginStartAsyncAction(invokeid, CTITLE, providers.AsReadOnly(), null, null);
        }
    }
}
