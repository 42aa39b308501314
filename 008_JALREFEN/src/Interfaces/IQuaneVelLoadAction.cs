/*
 * Adds and removes IQuaneVelAsyncActionProvider instances through Begin/End pairs, each with its
 * own event. The providers start and cancel their own work through that interface.
 */
using System;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelLoadAction
    {
        System.IAsyncResult BeginAddActionProvider(string invokeid, JALREFEN.Interfaces.IQuaneVelAsyncActionProvider provider, AsyncCallback callback, object state);

        bool EndAddActionProvider(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> AddActionProviderEvent;

        System.IAsyncResult BeginRemoveActionProvider(string invokeid, JALREFEN.Interfaces.IQuaneVelAsyncActionProvider provider, AsyncCallback callback, object state);

        bool EndRemoveActionProvider(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> RemoveActionProviderEvent;
    }
}
