/*
 * Proxies IInstanceData, including the IData members it inherits: data info, reads and writes run
 * as Begin, Cancel, End calls tied by the IAsyncResult from Begin, and ModifiedInDtm is read by
 * name. Three event fields keep local subscribers under one shared lock; adds call CheckKeepAlive,
 * and a remove that empties a list calls CheckAllowCollection. RaiseEvent routes an incoming event
 * name to the matching field and on to DoRaiseEvent, and EventsIsRegisted tells the base whether
 * any list still has handlers.
 */
using System;
using Fdt.Dtm.DataAccess;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class InstanceDataRemoteProxy : RemoteProxyBase, IInstanceData
    {
        #region Private Fields

        /// <summary>
        /// Each field stays null until its event gets a subscriber.
        /// </summary>
        private DataInfoChangedEventHandler _dataInfoChanged;
        private ModifiedInDtmChangedEventHandler _modifiedInDtmChanged;
        /// <summary>
        /// Shares the DataInfoChangedEventHandler type with _dataInfoChanged but is a separate
        /// list, so raising DataInfoChanged never reaches DataValueChanged subscribers.
        /// </summary>
        private DataInfoChangedEventHandler _dataValueChanged;

        /// <summary>
        /// One lock covers all three events, the IData one included.
        /// </summary>
        private readonly object _eventHandlerLock = new object();

        #endregion

        #region Constructor

        public InstanceDataRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #endregion

        #region IData Public Events

        /// <summary>
        /// Declared on IData while the other two belong to IInstanceData; the explicit interface
        /// names decide which one a caller reaches.
        /// </summary>
        event DataInfoChangedEventHandler IData.DataInfoChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                   _dataInfoChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                   _dataInfoChanged -= value;
                   // Only a remove that leaves this list null calls CheckAllowCollection; the
                   // other lists may still hold handlers.
                   if (_dataInfoChanged == null)
                        CheckAllowCollection();
                }
            }
        }

        #endregion

        #region IInstanceData Public Events

        event ModifiedInDtmChangedEventHandler IInstanceData.ModifiedInDtmChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                   _modifiedInDtmChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                   _modifiedInDtmChanged -= value;
                   if (_modifiedInDtmChanged == null)
                        CheckAllowCollection();
                }
            }
        }
        event DataInfoChangedEventHandler IInstanceData.DataValueChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                   _dataValueChanged += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                   _dataValueChanged -= value;
                   if (_dataValueChanged == null)
                        CheckAllowCollection();
                }
            }
        }

        #endregion

        #region IInstanceData Public Properties

        ModificationInDtm IInstanceData.ModifiedInDtm
        {
            // Read anew on each access; no value is cached.
            get { return InvokePropertyGet<ModificationInDtm>("ModifiedInDtm"); }
        }

        #endregion

        #region IData Public Methods

        // Get Data Info
        IAsyncResult IData.BeginGetDataInfo(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // No type argument: GetDataInfo sends no request, and its progress callback is the
            // non-generic kind.
            return InvokeBeginAsyncMethod("BeginGetDataInfo", progress, callback, asyncState);
        }
        void IData.CancelGetDataInfo(IAsyncResult asyncResult)
        {
            InvokeCancelAsyncMethod("CancelGetDataInfo", asyncResult);
        }
        DataInfo IData.EndGetDataInfo(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<DataInfo>("EndGetDataInfo", asyncResult);
        }

        // Read Data
        IAsyncResult IData.BeginRead(FdtList<ReadRequest> readRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
        {
            // The first type argument is the progress and result type, the second the request
            // list; for a read, ResponseInfo items come back through both progress and EndRead.
            return InvokeBeginAsyncMethod<FdtList<ResponseInfo>, FdtList<ReadRequest>>("BeginRead", readRequests, progress, callback, asyncState);
        }
        void IData.CancelRead(IAsyncResult asyncResult)
        {
            InvokeCancelAsyncMethod("CancelRead", asyncResult);
        }
        FdtList<ResponseInfo> IData.EndRead(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<FdtList<ResponseInfo>>("EndRead", asyncResult);
        }

        // Write Data
        IAsyncResult IData.BeginWrite(FdtList<WriteRequest> writeRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
        {
            // Same shape as BeginRead, with WriteRequest items in place of ReadRequest.
            return InvokeBeginAsyncMethod<FdtList<ResponseInfo>, FdtList<WriteRequest>>("BeginWrite", writeRequests, progress, callback, asyncState);
        }
        void IData.CancelWrite(IAsyncResult asyncResult)
        {
            // Needs the IAsyncResult of the matching BeginWrite.
            InvokeCancelAsyncMethod("CancelWrite", asyncResult);
        }
        FdtList<ResponseInfo> IData.EndWrite(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<FdtList<ResponseInfo>>("EndWrite", asyncResult);
        }

        #endregion

        #region RemoteProxyBase

        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate eventToRaise;
            switch (eventName)
            {
                case "DataInfoChanged":
                    eventToRaise = _dataInfoChanged;
                    break;
                case "ModifiedInDtmChanged":
                    eventToRaise = _modifiedInDtmChanged;
                    break;
                case "DataValueChanged":
                    // DataValueChanged and DataInfoChanged share a handler type, so only this name
                    // decides which list is raised.
                    eventToRaise = _dataValueChanged;
                    break;
                default:
                    // An unknown name returns null and raises nothing.
                    return null;
            }

            return DoRaiseEvent(eventToRaise, parameters);
        }

        protected override bool EventsIsRegisted()
        {
            // Any one non-null list makes this true.
            return _dataInfoChanged != null || _modifiedInDtmChanged != null || _dataValueChanged != null;
        }

        #endregion
    }
}
