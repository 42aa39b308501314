/*
 * Decides whether unused DTMs may be collected: collection is allowed only while an external
 * switch is on and no internal disable request is outstanding. Internal requests are counted, so
 * disable and enable calls nest, and both are ignored when the memory optimization setting is off.
 * Every change runs inside an OptimizationScope that compares the combined state before and after,
 * raising MemoryOptimizationSettingChanged only when it flips. Transitions are written to the
 * event log when a logging aspect exists.
 */
namespace MelmeNix.DtmRuntime.DtmLifeTimeManagement {
    using System;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Properties;
    
    internal class DtmLifeTimeController : BaseAspects, IDtmLifeTimeController {
        /// <summary>
        /// Guards mInternalRefs and the combined read in CouldCollectUnusedDtms.
        /// </summary>
        private readonly object mSyncLock;
        
        /// <summary>
        /// Read once at construction from settings, defaulting to true; when false, the internal
        /// enable and disable calls do nothing.
        /// </summary>
        private readonly bool mFeatureEnabled;
        
        /// <summary>
        /// Outstanding internal disable requests; collection needs this to be zero.
        /// </summary>
        private int mInternalRefs;
        
        private bool mExternalEnable;
        
        private MemoryOptimizationSettingChangedEvent mMemoryOptimizationSettingChanged;
        
        public DtmLifeTimeController(IBaseAspects baseAspects) : 
                base(baseAspects) {
            this.mSyncLock = new object();
            this.mExternalEnable = true;
            this.mInternalRefs = 0;
            this.mFeatureEnabled = base.Settings.GetSetting(MelmeNix.DtmRuntime.InternalModuleInfo.SettingName_EnableMemoryOptimization, true);
        }

        public event MemoryOptimizationSettingChangedEvent MemoryOptimizationSettingChanged {
            add {
                MemoryOptimizationSettingChangedEvent original;
                MemoryOptimizationSettingChangedEvent comparedTo;
                // Same compare-and-swap subscription loop: it retries until the field still holds
                // the delegate that was combined.
                original = this.mMemoryOptimizationSettingChanged;
                do {
                    comparedTo = original;
                    MemoryOptimizationSettingChangedEvent updated = ((MemoryOptimizationSettingChangedEvent)(System.Delegate.Combine(comparedTo, value)));
                    original = System.Threading.Interlocked.CompareExchange(ref this.mMemoryOptimizationSettingChanged, updated, comparedTo);
                } while ((original != comparedTo));
            }
            remove {
                MemoryOptimizationSettingChangedEvent original;
                MemoryOptimizationSettingChangedEvent comparedTo;
                original = this.mMemoryOptimizationSettingChanged;
                do {
                    comparedTo = original;
                    MemoryOptimizationSettingChangedEvent updated = ((MemoryOptimizationSettingChangedEvent)(System.Delegate.Remove(comparedTo, value)));
                    original = System.Threading.Interlocked.CompareExchange(ref this.mMemoryOptimizationSettingChanged, updated, comparedTo);
                } while ((original != comparedTo));
            }
        }

        public bool IsMemoryOptimizationExternallyEnabled {
            get {
                return this.mExternalEnable;
            }
            set {
                // The scope records the state before the switch changes and raises the event on
                // exit if the combined state differs; the log entry is written on every set, even
                // when the value is unchanged.
                using (new OptimizationScope(this)) {
                    this.mExternalEnable = value;
                    this.LogEvent(LogEventTypeEnum.Information, (this.mExternalEnable 
                                    ? DtmRuntimeCommonResources.RuntimeFrameMemoryOptimizationEnabledExternal
                                    : DtmRuntimeCommonResources.RuntimeFrameMemoryOptimizationDisabledExternal));
                }
            }
        }
        
        public bool CouldCollectUnusedDtms {
            get {
                lock (this.mSyncLock) {
                    return (this.mExternalEnable 
                                && (this.mInternalRefs == 0));
                }
            }
        }

        public void InternalEnableMemoryOptimization() {
            if (!mFeatureEnabled) {
                return;
            }
            using (new OptimizationScope(this)) {
                bool logStateChange = false;
                lock (this.mSyncLock) {
                    // Example: after two disable calls the count is 2; the first enable makes it 1
                    // with no log, and the second makes it 0 and logs that optimization is enabled
                    // again.
                    this.mInternalRefs--;
                    // More enable calls than disable calls raise InvalidOperationException.
                    if ((this.mInternalRefs < 0)) {
                        throw new InvalidOperationException(DtmRuntimeCommonResources.RuntimeFrameMemoryOptimizationInternalDisableInvalidState);
                    }
                    if ((this.mInternalRefs == 0)) {
                        logStateChange = true;
                    }
                }
                // Logging happens after the lock is released.
                if (logStateChange) {
                    this.LogEvent(LogEventTypeEnum.Information, DtmRuntimeCommonResources.RuntimeFrameMemoryOptimizationEnabledInternal);
                }
            }
        }

        public void InternalDisableMemoryOptimization() {
            if (!mFeatureEnabled) {
                return;
            }
            using (new OptimizationScope(this)) {
                bool logStateChange = false;
                lock (this.mSyncLock) {
                    this.mInternalRefs++;
                    // Only the first outstanding request, the count going from 0 to 1, is logged.
                    if ((this.mInternalRefs == 1)) {
                        logStateChange = true;
                    }
                }
                if (logStateChange) {
                    this.LogEvent(LogEventTypeEnum.Information, DtmRuntimeCommonResources.RuntimeFrameMemoryOptimizationDisabledInternal);
                }
            }
        }
        
        protected void LogEvent(LogEventTypeEnum type, string message, params object[] data) {
            // Without a logging aspect, the entry is dropped.
            if ((base.EventLoggingAspect == null)) {
                return;
            }
            LogEvent logEvent = new LogEvent();
            logEvent.Type = type;
            logEvent.Source = InternalModuleInfo.ModuleName;
            logEvent.Message = message;
            logEvent.Data = data;
            this.EventLoggingAspect.LogEvent(logEvent);
        }
        
        private void FireMemoryOptimizationSettingChanged(bool newState) {
            // The handler is copied once, so a concurrent unsubscribe cannot null it between the
            // check and the call.
            MemoryOptimizationSettingChangedEvent eventHandler = this.mMemoryOptimizationSettingChanged;
            if ((eventHandler != null)) {
                eventHandler(this, newState);
            }
        }
        
        /// <summary>
        /// Captures CouldCollectUnusedDtms when created and compares it on Dispose. Example: with
        /// the switch on and a count of 0 the state is true; a disable makes it false and the event
        /// fires with false; a second disable keeps it false and fires nothing.
        /// </summary>
        private sealed class OptimizationScope : IDisposable {
            private readonly bool mState;
            
            private DtmLifeTimeController mController;
            
            public OptimizationScope(DtmLifeTimeController controller) {
                mController = controller;
                mState = controller.CouldCollectUnusedDtms;
            }
            
            public void Dispose() {
                if ((mController == null)) {
                    return;
                }
                bool newState = mController.CouldCollectUnusedDtms;
                if ((newState != mState)) {
                    mController.FireMemoryOptimizationSettingChanged(newState);
                }
                // Clearing the controller makes a second Dispose do nothing.
                this.mController = null;
            }
        }
    }
}
