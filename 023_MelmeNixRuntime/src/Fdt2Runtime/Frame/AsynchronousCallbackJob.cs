/*
 * Runs a frame callback job on a worker thread. Execute runs the subclass's ExecuteImpl, keeps any
 * exception it throws, then reports completion by calling the supplied delegate with its cookie.
 * GetResult later rethrows the kept exception or returns GetResultImpl. Cleanup detaches the
 * delegate before CleanupImpl runs. Each job carries a non-empty owner tag, set once, which the
 * queue uses to group its running jobs.
 */
using System;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Frame
{
    internal abstract class AsynchronousCallbackJob : BaseAspectsFdt2, IAsynchronousCallbackJob
    {
        /// <summary>
        /// Guards _notifyDone so Cleanup cannot clear it while OnJobDone is invoking it.
        /// </summary>
        private readonly object _syncRoot = new object();

        private Guid _ownerDtmSystemTag;
        private Action<ulong> _notifyDone;
        private ulong _cookie;

        protected AsynchronousCallbackJob(IBaseAspects baseAspects, Guid ownerDtmSystemTag)
            : base(baseAspects)
        {
            if (ownerDtmSystemTag == Guid.Empty)
            {
                throw new ArgumentException("ownerDtmSystemTag");
            }

            _ownerDtmSystemTag = ownerDtmSystemTag;
        }

        /// <summary>
        /// Leaves the owner tag empty, so a subclass must set OwnerDtmSystemTag before the job is
        /// queued; the queue reads it when adding the job.
        /// </summary>
        protected AsynchronousCallbackJob(IBaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        /// <summary>
        /// Guid.Empty marks the tag as unset: the getter throws until it is set, and the setter
        /// accepts only one assignment.
        /// </summary>
        public Guid OwnerDtmSystemTag
        {
            get
            {
                if (_ownerDtmSystemTag == Guid.Empty)
                {
                    throw new InvalidOperationException("OwnerDtmSystemTag has NOT been initialized.");
                }

                return _ownerDtmSystemTag;
            }

            protected set
            {
                if (_ownerDtmSystemTag != Guid.Empty)
                {
                    throw new InvalidOperationException("OwnerDtmSystemTag can NOT be initialized more then once.");
                }

                _ownerDtmSystemTag = value;
            }
        }

        /// <summary>
        /// Filled by Execute when ExecuteImpl throws, and rethrown by GetResult on whatever thread
        /// calls it.
        /// </summary>
        private Exception ExecutionException { get; set; }

        public void Execute(Action<ulong> notifyDone, ulong cookie)
        {
            _notifyDone = notifyDone;
            _cookie = cookie;
            try
            {
                ExecuteImpl();
            }
            catch (Exception e)
            {
                ExecutionException = e;
            }
            finally
            {
                // Sits in finally so the completion delegate is invoked even when ExecuteImpl
                // throws; the error surfaces later through GetResult.
                OnJobDone();
            }
        }

        public object GetResult()
        {
            if (ExecutionException != null)
            {
                throw ExecutionException;
            }

            return GetResultImpl();
        }

        /// <summary>
        /// Clearing the delegate under the lock means that once this returns, OnJobDone no longer
        /// notifies the queue.
        /// </summary>
        public void Cleanup()
        {
            lock (_syncRoot)
            {
                _notifyDone = null;
            }

            CleanupImpl();
        }

        protected virtual object GetResultImpl()
        {
            return null;
        }

        protected abstract void ExecuteImpl();

        protected abstract void CleanupImpl();

        protected ITopologyNode GetChildNode(IDtmRuntimeProject frameProject, Guid childSystemTagGuid)
        {
            if (frameProject == null || frameProject.Topology == null || frameProject.Topology.AllNodes == null)
            {
                return null;
            }

            // Nodes are keyed by the GUID's string form. A null project, topology or node map, or
            // a missing key, yields null.
            string converted = GuidConverter.GuidToString(childSystemTagGuid); 
            if (!frameProject.Topology.AllNodes.Contains(converted))
            {
                return null;
            }

            return frameProject.Topology.AllNodes[converted];
        }

        private void OnJobDone()
        {
            lock (_syncRoot)
            {
                if (_notifyDone != null)
                {
                    _notifyDone(_cookie);
                }
            }
        }
    }
}
