namespace MelmeNix.DtmRuntime.Actions {
    using System;
    using MelmeNix.Runtime;

    /// <summary>
    /// A job that the <see cref="CallbackQueue"/> runs on its own thread for a DTM: the result (or the exception
    /// the job threw) is kept until the caller collects it; the queue is told when the job is done.
    /// </summary>
    internal abstract class AsynchronousCallbackJob : BaseAspects, IAsynchronousCallbackJob {
        private readonly object mSyncObject = new object();
        private readonly Guid mOwnerDtmSystemTag;
        private Action<UInt64> mCallback;
        private UInt64 mCallerId;
        private Exception mRuntimeException;

        protected AsynchronousCallbackJob(IBaseAspects aspects, Guid ownerDtmSystemTag) :
                base(aspects) {
            if (ownerDtmSystemTag == Guid.Empty) {
                throw new ArgumentException("Argument may not be empty", "ownerDtmSystemTag");
            }
            this.mOwnerDtmSystemTag = ownerDtmSystemTag;
        }

        public Guid OwnerDtmSystemTag {
            get {
                return this.mOwnerDtmSystemTag;
            }
        }

        public void Execute(Action<UInt64> notifyDone, UInt64 cookie) {
            this.mCallback = notifyDone;
            this.mCallerId = cookie;
            try {
                this.ExecuteImpl();
            } catch (Exception e) {
                this.mRuntimeException = e;
            } finally {
                lock (this.mSyncObject) {
                    if (this.mCallback != null) {
                        this.mCallback(this.mCallerId);
                    }
                }
            }
        }

        public object GetResult() {
            if (this.mRuntimeException != null) {
                throw this.mRuntimeException;
            }
            return this.GetResultImpl();
        }

        public void Cleanup() {
            lock (this.mSyncObject) {
                this.mCallback = null;
            }
            this.CleanupImpl();
        }

        protected abstract void ExecuteImpl();

        protected abstract void CleanupImpl();

        protected abstract object GetResultImpl();

        /// <summary>The topology node of a DTM, or null when the project has none for the tag.</summary>
        protected ITopologyNode GetChildNode(IDtmRuntimeProject frameProject, Guid childTag) {
            if (frameProject == null || frameProject.Topology == null || frameProject.Topology.AllNodes == null) {
                return null;
            }
            string tag = GuidConverter.GuidToString(childTag);
            if (!frameProject.Topology.AllNodes.Contains(tag)) {
                return null;
            }
            return frameProject.Topology.AllNodes[tag];
        }
    }
}
