/*
 * Base class for jobs that run work and then report back through a callback keyed by a caller id.
 * Execute stores the callback, runs ExecuteImpl, captures any exception, and invokes the callback
 * in every case. GetResult later rethrows the captured exception or returns GetResultImpl. Cleanup
 * clears the callback under the same lock the callback is invoked under, so after Cleanup returns
 * no callback fires, and an invocation already running finishes first. The owner DTM tag may be
 * set once, either by a constructor or by the protected setter.
 */
using System;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.Frame
{
    internal abstract class AsynchronousCallbackJob : BaseAspectsFdt3, IAsynchronousCallbackJob
    {
        /// <summary>
        /// Guards mCallback between ScheduleCallback and Cleanup, which may run on different
        /// threads.
        /// </summary>
        readonly object mSyncObject = new object();
        private Guid mOwnerDtmSystemTag;
        private Action<UInt64> mCallback;
        private UInt64 mCallerId;
        /// <summary>
        /// Holds the exception from ExecuteImpl until GetResult rethrows it.
        /// </summary>
        private Exception mRuntimeException;
    
        protected AsynchronousCallbackJob(IBaseAspects aspects, Guid ownerDtmSystemTag)
            : base(aspects)
        {
            // Guid.Empty is the "unset" marker for the owner tag, so it cannot be passed here.
            if ( ownerDtmSystemTag == Guid.Empty )
            {
                throw new ArgumentException( "Argument may not be empty" );
            }
            mOwnerDtmSystemTag = ownerDtmSystemTag;
        }
        
        /// <summary>
        /// Leaves the owner tag unset. Subclasses must assign OwnerDtmSystemTag before the getter
        /// is read, or the getter throws.
        /// </summary>
        protected AsynchronousCallbackJob(IBaseAspects aspects)
            : base(aspects)
        {
        
        }

        private Exception GetRuntimeException()
        {
            return mRuntimeException;
        }
        
        private void SetRuntimeException( Exception runtimeException )
        {
            mRuntimeException = runtimeException;
        }
        
        #region IAsynchronousCallbackJob Implementation

        public Guid OwnerDtmSystemTag
        {
            get
            {
                if (mOwnerDtmSystemTag == Guid.Empty)
                {
                    throw new InvalidOperationException( "The owner DTM system tag is not set" );
                }
                return mOwnerDtmSystemTag;
            }
            // Write-once: a second assignment throws, even with the same value.
            protected set
            {
                if (mOwnerDtmSystemTag != Guid.Empty)
                {
                    throw new InvalidOperationException( "The owner DTM system tag is set already" );
                }
                mOwnerDtmSystemTag = value;
            }
        }

        /// <summary>
        /// Exceptions from ExecuteImpl never leave this method. They are stored for GetResult, and
        /// the callback still receives callerId.
        /// </summary>
        public void Execute( Action<UInt64> callback, UInt64 callerId )
        {
            mCallback = callback;
            mCallerId = callerId;
            try
            {
                ExecuteImpl();
            }
            catch (Exception e)
            {
                SetRuntimeException( e );
            }
            finally
            {
                ScheduleCallback();
            }
            
        }

        /// <summary>
        /// Callers are expected to call this after the callback has fired.
        /// </summary>
        public object GetResult()
        {
            var runtimeException = GetRuntimeException();
            
            if( runtimeException != null)
            {
                throw runtimeException;
            }

            return GetResultImpl();
        }
        
        public void Cleanup()
        {
            lock( mSyncObject )
            {
                // Cleared under the lock, so a pending ScheduleCallback either already ran or sees
                // null and skips.
                mCallback = null;
            }

            CleanupImpl();
        }
#endregion

        protected virtual object GetResultImpl()
        {
            return null;
        }
        
        /// <summary>
        /// Executes the job
        /// </summary>
        protected abstract void ExecuteImpl();

        /// <summary>
        /// Cleans up the job
        /// </summary>
        protected abstract void CleanupImpl();

        /// <summary>
        /// Returns null if the project, its topology or the node collection is missing, or if the
        /// node collection has no entry for the tag. The tag is converted to its string key first.
        /// </summary>
        protected ITopologyNode GetChildNode(IDtmRuntimeProject frameProject, Guid childTag)
        {
            if ( frameProject == null ||
                 frameProject.Topology == null ||
                 frameProject.Topology.AllNodes == null)
            {
                return null;
            }
            var tagString = GuidConverter.GuidToString(childTag);
            if ( !frameProject.Topology.AllNodes.Contains(tagString) )
            {
                return null;
            }
            return frameProject.Topology.AllNodes[tagString];
        }

        private void ScheduleCallback()
        {
            lock (mSyncObject)
            {
                if ( mCallback != null )
                {
                    // Called while holding the lock, so Cleanup blocks until this callback
                    // returns.
                    mCallback( mCallerId );
                }
            }
        }
    }
}
