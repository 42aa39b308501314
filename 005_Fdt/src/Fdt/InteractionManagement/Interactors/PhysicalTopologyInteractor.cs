// ReSharper disable RedundantUsingDirective
using System;
using Fdt.Dtm;
using Fdt.Frame;

namespace Fdt.InteractionManagement.Interactors
{
    // ReSharper disable UnusedVariable
    /// <summary>
    /// PhysicalTopology interactor.
    /// </summary>
    /// <seealso cref="Fdt.InteractionManagement.Interactors.Interactor{Fdt.Frame.IPhysicalTopology}" />
    /// <seealso cref="Fdt.Frame.IPhysicalTopology" />
    internal class PhysicalTopologyInteractor
        : Interactor<Fdt.Frame.IPhysicalTopology>, Fdt.Frame.IPhysicalTopology
    {

        #region Public Methods

        /// <summary>
        /// Starts adding a connection on the wrapped topology; the caller gets back the interactor
        /// itself as the IAsyncResult.
        /// </summary>
        public IAsyncResult BeginAddConnection(Connection newConnection, AsyncCallback callback, object asyncState)
        {
            // No progress callback exists for topology calls, so null is passed where the
            // validation interactor passes its progress delegate.
            var asyncCallInteractor =
                InfrastructureService.CreateAsyncCallInteractor(
                    this, null, callback, asyncState);

            // BeginXyzA carries the wrapped Begin method, its argument, and the caller's callback
            // and state; the wrapped object is started only through the interactor.
            asyncCallInteractor.BeginXyzA(WrappedObject.BeginAddConnection, newConnection, callback, asyncState);

            return asyncCallInteractor;
        }

        /// <summary>
        /// Expects the IAsyncResult returned by BeginAddConnection.
        /// </summary>
        public void EndAddConnection(IAsyncResult asyncResult)
        {
            // CheckAsyncResult turns the caller's IAsyncResult back into the interactor that was
            // returned from the Begin call.
            var asyncCallInteractor = CheckAsyncResult(asyncResult);

            asyncCallInteractor.EndXyz(
                WrappedObject.EndAddConnection);
            // The interactor is disposed only after EndXyz returns, which closes the Begin/End
            // pair.
            asyncCallInteractor.Dispose();
        }

        /// <summary>
        /// Both the old and the new connection are passed through unchanged to the wrapped
        /// BeginMoveConnection.
        /// </summary>
        public IAsyncResult BeginMoveConnection(Connection oldConnection, Connection newConnection, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor =
                InfrastructureService.CreateAsyncCallInteractor(
                    this, null, callback, asyncState);

            // The two-argument form of BeginXyzA is used here; the pattern is otherwise the same
            // as for adding a connection.
            asyncCallInteractor.BeginXyzA(WrappedObject.BeginMoveConnection, oldConnection, newConnection, callback, asyncState);

            return asyncCallInteractor;
        }

        public void EndMoveConnection(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);

            asyncCallInteractor.EndXyz(
                WrappedObject.EndMoveConnection);
            asyncCallInteractor.Dispose();
        }

        /// <summary>
        /// Follows the same Begin pattern for removing a connection, with one connection argument.
        /// </summary>
        public IAsyncResult BeginRemoveConnection(Connection oldConnection, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor =
                InfrastructureService.CreateAsyncCallInteractor(
                    this, null, callback, asyncState);

            asyncCallInteractor.BeginXyzA(WrappedObject.BeginRemoveConnection, oldConnection, callback, asyncState);

            return asyncCallInteractor;
        }

        public void EndRemoveConnection(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);

            asyncCallInteractor.EndXyz(
                WrappedObject.EndRemoveConnection);
            asyncCallInteractor.Dispose();
        }

        /// <summary>
        /// Queries the connections of one topology node; the list itself is produced by the
        /// matching End call.
        /// </summary>
        public IAsyncResult BeginGetConnections(TopologyNode device, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor =
                InfrastructureService.CreateAsyncCallInteractor(
                    this, null, callback, asyncState);

            asyncCallInteractor.BeginXyzA(WrappedObject.BeginGetConnections, device, callback, asyncState);

            return asyncCallInteractor;
        }

        public FdtList<Connection> EndGetConnections(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);

            // EndXyz is generic here, so the wrapped EndGetConnections list is returned typed as
            // FdtList of Connection.
            FdtList<Connection> result = asyncCallInteractor.EndXyz(
                WrappedObject.EndGetConnections);
            asyncCallInteractor.Dispose();

            return result;
        }


        #endregion

        #region Handling of event subscribers (intended to be overridden)

        #region Event Handling

        /// <summary>
        /// Both overrides are empty, so no event handlers are attached to or detached from the
        /// wrapped topology object.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }

        #endregion

        #endregion
    }
}
