/*
 * Proxies that stand in for objects living on the other side of a remote link: each class
 * implements a platform interface by turning every property read, synchronous call and
 * Begin/Cancel/End asynchronous call into a named invocation through the RemoteProxyBase helpers.
 * Proxies that expose events keep handlers in private delegate fields guarded by a per-instance
 * lock; adding a handler calls CheckKeepAlive, and removing one calls CheckAllowCollection once
 * that event's field is null. Incoming remote events enter through RaiseEvent, which maps the
 * event name to its field and hands the delegate to DoRaiseEvent, while EventsIsRegisted reports
 * whether any field still holds a handler. The enumerator proxy converts KeyValuePairCarrier
 * results into typed pairs and turns object references into proxies through the managed object
 * table.
 */
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    using System;
    using System.Collections.Generic;
    using System.Windows;
    using Fdt.ClrExtension.Common.Messages;
    using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
    using Fdt.Dtm;
    using Fdt.Dtm.AccessControl;
    using Fdt.Dtm.DataAccess;
    using Fdt.Dtm.Functions;
    using Fdt.Frame;
    using Fdt.Frame.Ui;

    /// <summary>
    /// Proxy for IDtmUiMessaging with four events. The accessors, the RaiseEvent switch and
    /// EventsIsRegisted all name the same four fields, so adding an event means changing all three
    /// places in step.
    /// </summary>
    internal class DtmUiMessagingRemoteProxy : RemoteProxyBase, IDtmUiMessaging
    {
        /// <summary>
        /// Combined TransactionStarted handlers; null means no subscriber, which both the remove
        /// accessor and EventsIsRegisted test for.
        /// </summary>
        private TransactionStartedEventHandler _transactionStarted;
        private TransactionCommittedEventHandler _transactionCommitted;
        private TransactionClosedEventHandler _transactionClosed;
        private DtmUiEventOccuredEventHandler _dtmSpecificEventOccured;

        /// <summary>
        /// One lock is shared by all add and remove accessors of this instance, so subscriptions to
        /// different events are serialized too. RaiseEvent reads the fields without it; each += or
        /// -= stores a new delegate rather than mutating the old one, so a reference read there
        /// stays usable.
        /// </summary>
        private readonly object _eventHandlerLock = new object();

        public DtmUiMessagingRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        event TransactionStartedEventHandler IDtmUiMessaging.TransactionStarted
        {
            // CheckKeepAlive runs inside the lock after every add, whether or not the event
            // already had subscribers.
            add { lock (this._eventHandlerLock) { this._transactionStarted += value; this.CheckKeepAlive(); } }
            // Removing a handler that was never added leaves the field as it was, and removing
            // from an already null field keeps it null, so that case also calls
            // CheckAllowCollection. The call depends only on this event's field and happens even
            // while other events still have handlers.
            remove { lock (this._eventHandlerLock) { this._transactionStarted -= value; if (this._transactionStarted == null) { this.CheckAllowCollection(); } } }
        }
        event TransactionCommittedEventHandler IDtmUiMessaging.TransactionCommitted
        {
            add { lock (this._eventHandlerLock) { this._transactionCommitted += value; this.CheckKeepAlive(); } }
            remove { lock (this._eventHandlerLock) { this._transactionCommitted -= value; if (this._transactionCommitted == null) { this.CheckAllowCollection(); } } }
        }
        event TransactionClosedEventHandler IDtmUiMessaging.TransactionClosed
        {
            add { lock (this._eventHandlerLock) { this._transactionClosed += value; this.CheckKeepAlive(); } }
            remove { lock (this._eventHandlerLock) { this._transactionClosed -= value; if (this._transactionClosed == null) { this.CheckAllowCollection(); } } }
        }
        event DtmUiEventOccuredEventHandler IDtmUiMessaging.DtmSpecificEventOccured
        {
            add { lock (this._eventHandlerLock) { this._dtmSpecificEventOccured += value; this.CheckKeepAlive(); } }
            remove { lock (this._eventHandlerLock) { this._dtmSpecificEventOccured -= value; if (this._dtmSpecificEventOccured == null) { this.CheckAllowCollection(); } } }
        }

        DtmMessageTypes IDtmUiMessaging.UiMessageTypes
        {
            // The string is the remote member name; it must match it exactly, since nothing here
            // checks it.
            get { return this.InvokePropertyGet<DtmMessageTypes>("UiMessageTypes"); }
        }

        IAsyncResult IDtmUiMessaging.BeginSendMessages(FdtList<DtmRequestMessage> requests, ProgressCallback<FdtList<DtmResponseMessage>> progress, AsyncCallback callback, object asyncState)
        {
            // The first type argument is the payload type of the typed progress callback, and the
            // second is the type of the request list sent as the argument.
            // InstanceDataRemoteProxy's BeginRead and BeginWrite follow the same pattern.
            return this.InvokeBeginAsyncMethod<FdtList<DtmResponseMessage>, FdtList<DtmRequestMessage>>("BeginSendMessages", requests, progress, callback, asyncState);
        }
        void IDtmUiMessaging.CancelSendMessages(IAsyncResult asyncResult)
        {
            // The IAsyncResult returned by BeginSendMessages is passed back unchanged so the
            // remote side can identify which operation to cancel.
            this.InvokeCancelAsyncMethod("CancelSendMessages", asyncResult);
        }
        FdtList<DtmResponseMessage> IDtmUiMessaging.EndSendMessages(IAsyncResult asyncResult)
        {
            // Pairs with BeginSendMessages; the response list comes back typed as the requested
            // FdtList of response messages.
            return this.InvokeEndAsyncMethod<FdtList<DtmResponseMessage>>("EndSendMessages", asyncResult);
        }

        /// <summary>
        /// The event name carried in the remote message selects the handler field. An unknown name
        /// returns null without raising anything, so a misspelled name fails silently. A known
        /// event with no subscribers still reaches DoRaiseEvent, just with a null delegate.
        /// </summary>
        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate delegateToCall;
            switch (eventName)
            {
                case "TransactionStarted":
                    delegateToCall = this._transactionStarted;
                    break;
                case "TransactionCommitted":
                    delegateToCall = this._transactionCommitted;
                    break;
                case "TransactionClosed":
                    delegateToCall = this._transactionClosed;
                    break;
                case "DtmSpecificEventOccured":
                    delegateToCall = this._dtmSpecificEventOccured;
                    break;
                default:
                    return null;
            }
            return DoRaiseEvent(delegateToCall, parameters);
        }

        /// <summary>
        /// True while any of the four fields holds a handler. For example, with only
        /// DtmSpecificEventOccured subscribed, the inner conjunction is true &amp;&amp; true
        /// &amp;&amp; true &amp;&amp; false = false, and its negation gives true.
        /// </summary>
        protected override bool EventsIsRegisted()
        {
            return !(this._transactionStarted == null && this._transactionCommitted == null && this._transactionClosed == null && this._dtmSpecificEventOccured == null);
        }

    }
}


namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    using System;
    using System.Collections.Generic;
    using System.Collections;
    using Fdt.ClrExtension.Common.Messages;
    using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

    /// <summary>
    /// Proxy for a remote key/value sequence; enumeration itself is forwarded, and the enumerator
    /// it yields is what the invocation returns for that interface type.
    /// </summary>
    internal class EnumerableProxy<TKey, TValue> : RemoteProxyBase, IEnumerable<KeyValuePair<TKey, TValue>>
    {
        public EnumerableProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        public IEnumerator<KeyValuePair<TKey, TValue>> GetEnumerator()
        {
            // Nothing is cached: each call makes a new remote invocation, so two foreach loops
            // over the same proxy request two remote enumerators.
            return this.InvokeSynchroneousMethod<IEnumerator<KeyValuePair<TKey, TValue>>>("GetEnumerator");
        }

        System.Collections.IEnumerator IEnumerable.GetEnumerator()
        {
            // The non-generic path reuses the generic method, so both end in the same remote call.
            return GetEnumerator();
        }
    }
}


namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    using System;
    using System.Collections.Generic;
    using System.Collections;
    using Fdt.ClrExtension.Common.Messages;
    using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

    /// <summary>
    /// Every MoveNext, Reset, Dispose and Current access on this proxy is a separate remote round
    /// trip; no element is fetched ahead or buffered.
    /// </summary>
    internal class EnumeratorProxy<TKey, TValue> : RemoteProxyBase, IEnumerator<KeyValuePair<TKey, TValue>>
    {
        public EnumeratorProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        void IDisposable.Dispose()
        {
            // The interface type argument names IDisposable as the interface that declares
            // Dispose, since this class implements it explicitly.
            this.InvokeSynchroneousMethodVoidOnInterface<IDisposable>("Dispose");
        }

        bool System.Collections.IEnumerator.MoveNext()
        {
            // MoveNext and Reset are declared on the non-generic IEnumerator, so that interface is
            // named as the target of the invocation.
            return this.InvokeSynchroneousMethodOnInterface<bool, System.Collections.IEnumerator>("MoveNext");
        }

        void System.Collections.IEnumerator.Reset()
        {
            this.InvokeSynchroneousMethodVoidOnInterface<System.Collections.IEnumerator>("Reset");
        }

        KeyValuePair<TKey, TValue> IEnumerator<KeyValuePair<TKey, TValue>>.Current
        {
            get
            {
                // A missing carrier yields a default pair (default key and default value) instead
                // of throwing, because a KeyValuePair cannot be null.
                var current = this.InvokePropertyGet<KeyValuePairCarrier>("Current");
                if (current == null)
                    return new KeyValuePair<TKey, TValue>();

                return ProcessCurrent(current);
            }
        }

        object System.Collections.IEnumerator.Current
        {
            get
            {
                // The non-generic Current reads the property through the non-generic interface as
                // object. Anything that is not a KeyValuePairCarrier, including null, is returned
                // as null, and a carrier is returned as a boxed typed pair.
                object objCurrent = this.InvokePropertyGetOnInterface<System.Collections.IEnumerator, object>("Current");
                var current = objCurrent as KeyValuePairCarrier;

                if (current == null)
                    return null;

                return ProcessCurrent(current);
            }
        }

        /// <summary>
        /// Turns a carrier into a typed pair: the key is resolved as a plain parameter and cast to
        /// TKey, while the value is resolved as a proxy or as a plain parameter.
        /// </summary>
        private KeyValuePair<TKey, TValue> ProcessCurrent(KeyValuePairCarrier current)
        {
            // If the resolved key is null and TKey is a non-nullable value type, this cast throws
            // NullReferenceException; a resolved key of another type throws InvalidCastException.
            var key = (TKey)ParameterCarrier.Resolve(current.Key);

            // A null value carrier leaves the value at default(TValue); one that is not an object
            // reference is resolved as a plain parameter.
            TValue value = default(TValue);

            var carrier = current.Value;
            if (carrier != null)
            {
                if (carrier.IsObjectReference)
                {
                    // The object reference is looked up in, or added to, the managed object table,
                    // so the value comes back as a proxy object rather than a raw reference.
                    var valueObjectReference = carrier.ResolveObjectReference();
                    var valueProxyObject = this.ManagedObjectTable.GetOrAddRemoteObject(valueObjectReference);
                    // A null result from the table leaves value at default(TValue). A non-null
                    // result must be castable to TValue, or the cast throws InvalidCastException.
                    if (valueProxyObject != null)
                        value = (TValue)valueProxyObject;
                }
                else
                {
                    // The same casting rules as for the key apply: for a value-type TValue, a null
                    // resolved value throws.
                    value = (TValue)ParameterCarrier.Resolve(carrier);
                }
            }
            return new KeyValuePair<TKey, TValue>(key, value);
        }
    }
}
namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    using System;

    using Fdt.ClrExtension.Common.Messages;
    using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
    using Fdt.Frame;
    using Fdt.Frame.Ui;

    /// <summary>
    /// Read-only proxy for IFrame. Each property read is a separate remote invocation and is not
    /// cached, so reading FrameUi twice makes two round trips.
    /// </summary>
    internal class FrameRemoteProxy : RemoteProxyBase, IFrame
    {
        public FrameRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        IFrameUi IFrame.FrameUi
        {
            // The requested type argument decides what the invocation must return; for interface
            // types such as IFrameUi, that is whatever object the base helper supplies for the
            // remote value.
            get { return this.InvokePropertyGet<IFrameUi>("FrameUi"); }
        }

        #region IFrame Members


        ITopology IFrame.Topology
        {
            get { return this.InvokePropertyGet<ITopology>("Topology"); }
        }

        ITrace IFrame.Trace
        {
            get { return this.InvokePropertyGet<ITrace>("Trace"); }
        }

        IAuditTrail IFrame.AuditTrail
        {
            get { return this.InvokePropertyGet<IAuditTrail>("AuditTrail"); }
        }

        IProcessImageValidation IFrame.ProcessImageValidation
        {
            get { return this.InvokePropertyGet<IProcessImageValidation>("ProcessImageValidation"); }
        }

        IPhysicalTopology IFrame.PhysicalTopology
        {
            get { return this.InvokePropertyGet<IPhysicalTopology>("PhysicalTopology"); }
        }

        Version IFrame.FdtVersion
        {
            // FdtVersion is read remotely on each access like the other properties.
            get { return this.InvokePropertyGet<Version>("FdtVersion"); }
        }

        #endregion
    }
}

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    using System;
    using System.Windows;
    using Fdt.ClrExtension.Common.Messages;
    using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
    using Fdt.Dtm.Functions;
    using Fdt.Frame.Ui;
    using MessageBoxButton = System.Windows.MessageBoxButton;
    using MessageBoxImage = System.Windows.MessageBoxImage;
    using MessageBoxResult = System.Windows.MessageBoxResult;

    /// <summary>
    /// Proxy for IFrameUi. The message box overloads, the progress call and the DTM UI open/close
    /// operations are all forwarded by name.
    /// </summary>
    internal class FrameUiRemoteProxy : RemoteProxyBase, IFrameUi
    {
        public FrameUiRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        /// <summary>
        /// All five ShowMessageBox overloads send the same name "ShowMessageBox"; only the type
        /// argument list and the arguments passed differ, growing by one parameter per overload.
        /// </summary>
        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText)
        {
            return this.InvokeSynchroneousMethod<MessageBoxResult, string>("ShowMessageBox", messageBoxText);
        }

        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText, string caption)
        {
            return this.InvokeSynchroneousMethod<MessageBoxResult, string, string>("ShowMessageBox", messageBoxText, caption);
        }

        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText, string caption, MessageBoxButton button)
        {
            return this.InvokeSynchroneousMethod<MessageBoxResult, string, string, MessageBoxButton>("ShowMessageBox", messageBoxText, caption, button);
        }

        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText, string caption, MessageBoxButton button, MessageBoxImage icon)
        {
            return this.InvokeSynchroneousMethod<MessageBoxResult, string, string, MessageBoxButton, MessageBoxImage>("ShowMessageBox", messageBoxText, caption, button, icon);
        }

        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText, string caption, MessageBoxButton button, MessageBoxImage icon, MessageBoxResult defaultResult)
        {
            // The type arguments list the result type first, then each argument type in the order
            // the arguments are passed.
            return this.InvokeSynchroneousMethod<MessageBoxResult, string, string, MessageBoxButton, MessageBoxImage, MessageBoxResult>("ShowMessageBox", messageBoxText, caption, button, icon, defaultResult);
        }

        Fdt.Frame.Ui.IProgressUi IFrameUi.ShowProgress(string message, CancelEventHandler cancelCallback)
        {
            // The cancel callback delegate is sent as an ordinary argument, and the returned
            // IProgressUi is whatever the invocation yields for that interface.
            return this.InvokeSynchroneousMethod<IProgressUi, string, CancelEventHandler>("ShowProgress", message, cancelCallback);
        }
        
        IAsyncResult IFrameUi.BeginOpenDtmUi(UiFunction function, AsyncCallback callback, object asyncState)
        {
            // The UI calls take no progress callback, so the Begin helper is called with only the
            // argument, the completion callback and the state.
            return this.InvokeBeginAsyncMethod<UiFunction>("BeginOpenDtmUi", function, callback, asyncState);
        }

        void IFrameUi.EndOpenDtmUi(IAsyncResult asyncResult)
        {
            // EndOpenDtmUi has no result, so the Void variant of the End helper is used; it still
            // has to be called with the IAsyncResult from BeginOpenDtmUi.
            this.InvokeEndAsyncMethodVoid("EndOpenDtmUi", asyncResult);
        }

        IAsyncResult IFrameUi.BeginCloseDtmUi(InvokeId invokeId, AsyncCallback callback, object asyncState)
        {
            // The window to close is identified by the InvokeId passed as the single argument.
            return this.InvokeBeginAsyncMethod<InvokeId>("BeginCloseDtmUi", invokeId, callback, asyncState);
        }

        void IFrameUi.EndCloseDtmUi(IAsyncResult asyncResult)
        {
            this.InvokeEndAsyncMethodVoid("EndCloseDtmUi", asyncResult);
        }

        IAsyncResult IFrameUi.BeginOpenDtmUiModal(UiFunction function, AsyncCallback callback, object asyncState)
        {
            // The modal variant uses its own remote names, and unlike the non-modal pair its End
            // call returns a FunctionResult.
            return this.InvokeBeginAsyncMethod<UiFunction>("BeginOpenDtmUiModal", function, callback, asyncState);
        }

        FunctionResult IFrameUi.EndOpenDtmUiModal(IAsyncResult asyncResult)
        {
            return this.InvokeEndAsyncMethod<FunctionResult>("EndOpenDtmUiModal", asyncResult);
        }
    }
}
namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    using System;
    using Fdt.Dtm.Functions;
    using Fdt.ClrExtension.Common.Messages;
    using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

    /// <summary>
    /// Proxy for IFunction with a single event. It follows the same lock, keep-alive and raise
    /// pattern as the other event proxies.
    /// </summary>
    internal class FunctionRemoteProxy : RemoteProxyBase, IFunction
    {
        private FunctionsChangedEventHandler _functionsChanged;

        private readonly object _eventHandlerLock = new object();

        public FunctionRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        event FunctionsChangedEventHandler IFunction.FunctionsChanged
        {
            add { lock (this._eventHandlerLock) { this._functionsChanged += value; this.CheckKeepAlive(); } }
            // As elsewhere, removing from an already empty field still calls CheckAllowCollection.
            remove { lock (this._eventHandlerLock) { this._functionsChanged -= value; if (this._functionsChanged == null) { this.CheckAllowCollection(); } } }
        }


        FunctionInfo IFunction.FunctionInfo
        {
            get { return this.InvokePropertyGet<FunctionInfo>("FunctionInfo"); }
        }

        /// <summary>
        /// Only "FunctionsChanged" is recognized; any other name returns null.
        /// </summary>
        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate delegateToCall;
            switch (eventName)
            {
                case "FunctionsChanged":
                    delegateToCall = this._functionsChanged;
                    break;
                default:
                    return null;
            }
            return DoRaiseEvent(delegateToCall, parameters);
        }

        /// <summary>
        /// With one event field, the proxy counts as having subscribers exactly when that field is
        /// non-null.
        /// </summary>
        protected override bool EventsIsRegisted()
        {
            return this._functionsChanged != null;
        }

    }
}


namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    using System;
    using System.Collections.Generic;
    using System.Collections;
    using Fdt.ClrExtension.Common.Messages;
    using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
    using Fdt.Dtm;
    using Fdt.Dtm.DataAccess;

    /// <summary>
    /// Proxy for IHardwareInformation, exposing a single cancellable asynchronous scan.
    /// </summary>
    internal class HardwareInformationRemoteProxy : RemoteProxyBase, IHardwareInformation
    {
        public HardwareInformationRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        IAsyncResult IHardwareInformation.BeginHardwareScan(Guid protocolId, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // The progress callback here is the non-generic ProgressCallback, so only the argument
            // type (Guid) is given as a type argument.
            return this.InvokeBeginAsyncMethod<Guid>("BeginHardwareScan", protocolId, progress, callback, asyncState);
        }
        void IHardwareInformation.CancelHardwareScan(IAsyncResult asyncResult)
        {
            this.InvokeCancelAsyncMethod("CancelHardwareScan", asyncResult);
        }
        DeviceScanInfo IHardwareInformation.EndHardwareScan(IAsyncResult asyncResult)
        {
            // Ends the scan started by BeginHardwareScan and returns its DeviceScanInfo result.
            return this.InvokeEndAsyncMethod<DeviceScanInfo>("EndHardwareScan", asyncResult);
        }
    }
}


namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    using System;
    using System.Collections.Generic;
    using System.Collections;
    using Fdt.ClrExtension.Common.Messages;
    using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
    using Fdt.Dtm;
    using Fdt.Dtm.DataAccess;
    using Fdt.Dtm.AccessControl;

    /// <summary>
    /// The members are implemented explicitly against ICustomConfiguration, the interface that
    /// declares them, even though the class is declared as implementing
    /// IInstanceCustomConfiguration.
    /// </summary>
    internal class InstanceCustomConfigurationRemoteProxy : RemoteProxyBase, IInstanceCustomConfiguration
    {
        public InstanceCustomConfigurationRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        IAsyncResult ICustomConfiguration.BeginGetAllDataInfo(AsyncCallback callback, object asyncState)
        {
            // With no argument and no progress, the non-generic Begin helper takes only the
            // callback and the state.
            return this.InvokeBeginAsyncMethod("BeginGetAllDataInfo", callback, asyncState);
        }
        DataInfo ICustomConfiguration.EndGetAllDataInfo(IAsyncResult asyncResult)
        {
            return this.InvokeEndAsyncMethod<DataInfo>("EndGetAllDataInfo", asyncResult);
        }
        IAsyncResult ICustomConfiguration.BeginEnableParameters(FdtList<IdReference> accessibleDataItemIds, AsyncCallback callback, object asyncState)
        {
            // The list of data item ids is sent as the single argument; completion is collected by
            // EndEnableParameters, which returns nothing.
            return this.InvokeBeginAsyncMethod<FdtList<IdReference>>("BeginEnableParameters", accessibleDataItemIds, callback, asyncState);
        }
        void ICustomConfiguration.EndEnableParameters(IAsyncResult asyncResult)
        {
            this.InvokeEndAsyncMethodVoid("EndEnableParameters", asyncResult);
        }
    }
}


namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    using System;
    using System.Collections.Generic;
    using System.Collections;
    using Fdt.ClrExtension.Common.Messages;
    using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
    using Fdt.Dtm;
    using Fdt.Dtm.DataAccess;

    /// <summary>
    /// Proxy for IInstanceData. DataInfoChanged comes from IData, while ModifiedInDtmChanged and
    /// DataValueChanged come from IInstanceData; all three share one lock.
    /// </summary>
    internal class InstanceDataRemoteProxy : RemoteProxyBase, IInstanceData
    {
        private DataInfoChangedEventHandler _dataInfoChanged;
        private ModifiedInDtmChangedEventHandler _modifiedInDtmChanged;

        /// <summary>
        /// This field has the same delegate type as _dataInfoChanged but keeps a separate handler
        /// list; it is raised only for the name "DataValueChanged".
        /// </summary>
        private DataInfoChangedEventHandler _dataValueChanged;

        private readonly object _eventHandlerLock = new object();

        public InstanceDataRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        event DataInfoChangedEventHandler IData.DataInfoChanged
        {
            add { lock (this._eventHandlerLock) { this._dataInfoChanged += value; this.CheckKeepAlive(); } }
            remove { lock (this._eventHandlerLock) { this._dataInfoChanged -= value; if (this._dataInfoChanged == null) { this.CheckAllowCollection(); } } }
        }
        event ModifiedInDtmChangedEventHandler IInstanceData.ModifiedInDtmChanged
        {
            add { lock (this._eventHandlerLock) { this._modifiedInDtmChanged += value; this.CheckKeepAlive(); } }
            remove { lock (this._eventHandlerLock) { this._modifiedInDtmChanged -= value; if (this._modifiedInDtmChanged == null) { this.CheckAllowCollection(); } } }
        }
        event DataInfoChangedEventHandler IInstanceData.DataValueChanged
        {
            add { lock (this._eventHandlerLock) { this._dataValueChanged += value; this.CheckKeepAlive(); } }
            remove { lock (this._eventHandlerLock) { this._dataValueChanged -= value; if (this._dataValueChanged == null) { this.CheckAllowCollection(); } } }
        }

        #region IInstanceData Members

        ModificationInDtm IInstanceData.ModifiedInDtm
        {
            // The ModifiedInDtm state is read remotely on every access.
            get { return this.InvokePropertyGet<ModificationInDtm>("ModifiedInDtm"); }
        }

        #endregion

        #region IData
        IAsyncResult IData.BeginGetDataInfo(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // The progress callback is passed without any typed argument, since GetDataInfo takes
            // no request.
            return this.InvokeBeginAsyncMethod("BeginGetDataInfo", progress, callback, asyncState);
        }

        void IData.CancelGetDataInfo(IAsyncResult asyncResult)
        {
            this.InvokeCancelAsyncMethod("CancelGetDataInfo", asyncResult);
        }

        DataInfo IData.EndGetDataInfo(IAsyncResult asyncResult)
        {
            return this.InvokeEndAsyncMethod<DataInfo>("EndGetDataInfo", asyncResult);
        }

        IAsyncResult IData.BeginRead(FdtList<ReadRequest> readRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
        {
            // The read requests are sent as the argument, and the progress callback receives
            // partial response lists typed like the final result of EndRead.
            return this.InvokeBeginAsyncMethod<FdtList<ResponseInfo>, FdtList<ReadRequest>>("BeginRead", readRequests, progress, callback, asyncState);
        }

        void IData.CancelRead(IAsyncResult asyncResult)
        {
            // Cancels using the IAsyncResult from BeginRead; the write operation follows the same
            // Begin/Cancel/End sequence.
            this.InvokeCancelAsyncMethod("CancelRead", asyncResult);
        }

        FdtList<ResponseInfo> IData.EndRead(IAsyncResult asyncResult)
        {
            return this.InvokeEndAsyncMethod<FdtList<ResponseInfo>>("EndRead", asyncResult);
        }

        IAsyncResult IData.BeginWrite(FdtList<WriteRequest> writeRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
        {
            return this.InvokeBeginAsyncMethod<FdtList<ResponseInfo>, FdtList<WriteRequest>>("BeginWrite", writeRequests, progress, callback, asyncState);
        }

        void IData.CancelWrite(IAsyncResult asyncResult)
        {
            this.InvokeCancelAsyncMethod("CancelWrite", asyncResult);
        }

        FdtList<ResponseInfo> IData.EndWrite(IAsyncResult asyncResult)
        {
            return this.InvokeEndAsyncMethod<FdtList<ResponseInfo>>("EndWrite", asyncResult);
        }
        #endregion

        /// <summary>
        /// Maps each remote event name to its field. A name not in this switch, such as a typo,
        /// returns null and raises nothing.
        /// </summary>
        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate delegateToCall;
            switch (eventName)
            {
                case "DataInfoChanged":
                    delegateToCall = this._dataInfoChanged;
                    break;
                case "ModifiedInDtmChanged":
                    delegateToCall = this._modifiedInDtmChanged;
                    break;
                case "DataValueChanged":
                    delegateToCall = this._dataValueChanged;
                    break;
                default:
                    return null;
            }
            return DoRaiseEvent(delegateToCall, parameters);
        }

        protected override bool EventsIsRegisted()
        {
            // True while at least one of the three fields is non-null, for example when only
            // DataValueChanged has a subscriber.
            return !(this._dataInfoChanged == null && this._modifiedInDtmChanged == null && this._dataValueChanged == null);
        }
    }
}
namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal
{
    using System;

    /// <summary>
    /// A plain holder for the three values that go with an asynchronous call: the completion
    /// callback, the progress delegate and the caller's state.
    /// </summary>
    internal class AsyncParameters
    {
        public AsyncCallback Callback { get; set; }
        /// <summary>
        /// Typed as Delegate, so either the non-generic ProgressCallback or a
        /// ProgressCallback&lt;T&gt; fits here.
        /// </summary>
        public Delegate Progress { get; set; }
        public object AsyncState { get; set; }
    }
}
