/*
 * Base for a DTM container that tracks whether it is still in use and reports progress periods.
 * Three Referencer counters, for clients, tasks and other DTMs, share one lock; together with the
 * subclass's CanBeDisposed they decide IsActive, and their latest access time gives
 * LastAccessUtcTime. Pending progress operations and open UI calls are counted together, raising a
 * progressable-period enter event when the count reaches one and a leave event when it falls to
 * zero. Subclasses supply the DTM data and hook its events through RegisterForDtmDataEvents and
 * UnregisterFromDtmDataEvents.
 */
namespace MelmeNix.DtmRuntime {
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Linq;
    using MelmeNix.DtmRuntime.Data;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Callbacks;
    
    public abstract class DtmContainerBase : BaseAspects {
        /// <summary>
        /// Shared by the three Referencer instances and IsActive, so all reference checks run under
        /// one lock.
        /// </summary>
        private readonly object mSyncObject = new object();
        
        private readonly Referencer mClientReferences;
        
        private readonly Referencer mTaskReferences;
        
        private readonly Referencer mDtmReferences;
        
        /// <summary>
        /// Invoke ids of DTM UI functions opened and not yet closed; counted together with
        /// mPendingProgressOperationCallCount.
        /// </summary>
        private readonly List<string> mPendingDtmMethodCalls;
        
        private IDtmData mDtmData;
        
        /// <summary>
        /// Progress operations started and not yet stopped; kept at zero or above.
        /// </summary>
        private int mPendingProgressOperationCallCount;
        
        protected readonly DTMProxyEvents _dtmContainerEvents;
        
        private ActiveStateChangedEvent mActiveStateChanged;
        
        private IEnvironment mEnvironment;
        
        protected DtmContainerBase(IBaseAspects baseAspects) : 
                base(baseAspects) {
            this.mClientReferences = new Referencer(mSyncObject);
            this.mTaskReferences = new Referencer(mSyncObject);
            this.mDtmReferences = new Referencer(mSyncObject);
            this.mPendingDtmMethodCalls = new List<string>();
            this._dtmContainerEvents = new DTMProxyEvents();
        }
        
        public bool IsActive {
            get {
                // Checks client, task and DTM references in turn; any reference held makes the
                // container active, and with none held it is active only if the subclass reports
                // it cannot be disposed.
                lock (this.mSyncObject) {
                    if (this.mClientReferences.HasReference) {
                        return true;
                    }
                    if (this.mTaskReferences.HasReference) {
                        return true;
                    }
                    if (this.mDtmReferences.HasReference) {
                        return true;
                    }
                    return !this.CanBeDisposed;
                }
            }
        }
        
        public DateTime LastAccessUtcTime {
            get {
                // Each Referencer's time is read on its own and the latest wins; for example,
                // client at t=3, task at t=7 and DTM at t=5 give t=7.
                DateTime clientAccess = this.mClientReferences.LastAccessUtcTime;
                DateTime taskAccess = this.mTaskReferences.LastAccessUtcTime;
                DateTime dtmAccess = this.mDtmReferences.LastAccessUtcTime;
                DateTime result = ((clientAccess > taskAccess) 
                            ? clientAccess
                            : taskAccess);
                result = ((dtmAccess > result) 
                            ? dtmAccess
                            : result);
                return result;
            }
        }

        public event ActiveStateChangedEvent ActiveStateChanged {
            add {
                ActiveStateChangedEvent original;
                ActiveStateChangedEvent comparedTo;
                // Lock-free subscribe: builds a combined delegate and publishes it with
                // CompareExchange only if the field still holds the value read; if another thread
                // changed it meanwhile, the loop retries with the newer value.
                original = this.mActiveStateChanged;
                do {
                    comparedTo = original;
                    ActiveStateChangedEvent updated = ((ActiveStateChangedEvent)(System.Delegate.Combine(comparedTo, value)));
                    original = System.Threading.Interlocked.CompareExchange(ref this.mActiveStateChanged, updated, comparedTo);
                } while ((original != comparedTo));
            }
            remove {
                ActiveStateChangedEvent original;
                ActiveStateChangedEvent comparedTo;
                // Same retry loop as add, removing the handler instead.
                original = this.mActiveStateChanged;
                do {
                    comparedTo = original;
                    ActiveStateChangedEvent updated = ((ActiveStateChangedEvent)(System.Delegate.Remove(comparedTo, value)));
                    original = System.Threading.Interlocked.CompareExchange(ref this.mActiveStateChanged, updated, comparedTo);
                } while ((original != comparedTo));
            }
        }

        public Referencer ClientReferences {
            get {
                return this.mClientReferences;
            }
        }
        
        public Referencer TaskReferences {
            get {
                return this.mTaskReferences;
            }
        }
        
        public Referencer DtmReferences {
            get {
                return this.mDtmReferences;
            }
        }
        
        public IDtmProxyEvents Events {
            get {
                return _dtmContainerEvents;
            }
        }
        
        protected abstract bool CanBeDisposed {
            get;
        }
        
        public IReadOnlyCollection<BusProtocol> ActiveProtocols {
            get {
                return mDtmData.ActiveProtocols;
            }
            set {
                // A null value stores an empty list; the input is copied into a read-only
                // collection before it is stored on the DTM data and passed to
                // OnActiveProtocolsChanged.
                ReadOnlyCollection<BusProtocol> protocols = ((value == null) 
                                ? new List<BusProtocol>()
                                : value.ToList()).AsReadOnly();
                mDtmData.ActiveProtocols = protocols;
                this.OnActiveProtocolsChanged(protocols);
            }
        }
        
        public IDtmData DtmData {
            get {
                return mDtmData;
            }
            protected set {
                // Assigning the same instance does nothing, so handlers are not registered twice.
                if ((this.mDtmData == value)) {
                    return;
                }
                // Handlers on the old data are removed before the field changes; the subclass then
                // registers on the new value.
                if ((this.mDtmData != null)) {
                    this.UnregisterFromDtmDataEvents();
                }
                mDtmData = value;
                this.RegisterForDtmDataEvents(mDtmData);
            }
        }
        
        public string DtmId {
            get {
                return this.DtmData.DtmId;
            }
        }
        
        public Guid SystemTag {
            get {
                return this.DtmData.SystemTag;
            }
        }
        
        public ITypeInfoProvider DtmDeviceTypeInfo {
            get {
                return this.DtmData.DeviceTypeInfo;
            }
        }
        
        public string SystemGuiLabel {
            get {
                return this.DtmData.XmlParameterTag;
            }
        }
        
        protected IEnvironment Environment {
            get {
                return this.mEnvironment;
            }
            set {
                this.mEnvironment = value;
            }
        }
        
        public void OnDtmProgressOperationStarted() {
            // The operation is counted first, so the enter event fires only when it is the first
            // pending operation or UI call.
            mPendingProgressOperationCallCount++;
            this.OnDtmMethodCalled();
        }
        
        public void OnDtmProgressOperationStopped() {
            mPendingProgressOperationCallCount--;
            // A stop without a matching start leaves the count at zero; OnDtmMethodReturned still
            // runs and, with nothing pending, raises the leave event again.
            if ((mPendingProgressOperationCallCount < 0)) {
                mPendingProgressOperationCallCount = 0;
            }
            this.OnDtmMethodReturned();
        }
        
        protected void OnDtmUiOpening(string invokeId) {
            // The invoke id is added before OnDtmMethodCalled, so the new call is part of the
            // count that decides the enter event.
            this.mPendingDtmMethodCalls.Add(invokeId);
            this.OnDtmMethodCalled();
            _dtmContainerEvents.OnDtmUiFunctionStarted(this, DtmId, invokeId);
        }
        
        public void OnDtmUiOpened(string invokeId) {
            _dtmContainerEvents.OnDtmUiFunctionOpened(this, DtmId, invokeId);
        }
        
        protected void OnDtmUiClosed(string invokeId, bool isFrameRefuseToOpen = false) {
            // Only a known invoke id lowers the pending count; an unknown one leaves it unchanged.
            if (this.mPendingDtmMethodCalls.Contains(invokeId)) {
                this.mPendingDtmMethodCalls.Remove(invokeId);
            }
            // When the frame refused to open the UI, no closed event is sent, but the pending
            // count is still updated and can end the progressable period.
            if (!isFrameRefuseToOpen) {
                _dtmContainerEvents.OnDtmUiFunctionClosed(this, DtmId, invokeId);
            }
            this.OnDtmMethodReturned();
        }
        
        protected virtual void OnActiveProtocolsChanged(IReadOnlyCollection<BusProtocol> activeProtocols) {
        }
        
        protected void CheckActiveStateChanged() {
            // Fires only when the container is now inactive; an active container raises nothing.
            if (!this.IsActive) {
                this.FireActiveStateChanged();
            }
        }
        
        private void OnDtmMethodCalled() {
            // Example: starting a progress operation gives a total of 1 and raises enter; opening
            // a UI then gives 2 and raises nothing.
            if ((((this.mPendingProgressOperationCallCount 
                        + this.mPendingDtmMethodCalls.Count) 
                        == 1))) {
                _dtmContainerEvents.OnDTMProgressablePeriodEnter(this, DtmId);
            }
        }
        
        private void OnDtmMethodReturned() {
            // Continuing the example: stopping the operation leaves 1, and closing the UI gives 0
            // and raises leave.
            if ((((this.mPendingProgressOperationCallCount 
                        + this.mPendingDtmMethodCalls.Count) 
                        == 0))) {
                _dtmContainerEvents.OnDTMProgressablePeriodLeave(this, DtmId);
            }
        }
        
        private void FireActiveStateChanged() {
            // The handler is copied once, so a concurrent unsubscribe cannot null it between the
            // check and the call.
            ActiveStateChangedEvent eventHandler = this.mActiveStateChanged;
            if ((eventHandler != null)) {
                ActiveStateChangedArguments arguments = new ActiveStateChangedArguments();
                arguments.DtmId = DtmId;
                // IsActive is read again here, so the argument reflects the state at the moment
                // the event is raised.
                arguments.IsActive = IsActive;
                eventHandler(this, arguments);
            }
        }
        
        /// <summary>
        /// Called from the DtmData setter with the new value, after any registration on the old one
        /// was removed.
        /// </summary>
        protected abstract void RegisterForDtmDataEvents(IDtmData dtmData);
        
        protected abstract void UnregisterFromDtmDataEvents();
    }
}
