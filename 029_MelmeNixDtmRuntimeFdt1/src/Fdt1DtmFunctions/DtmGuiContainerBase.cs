using System;
using System.Threading;
using MelmeNix.DtmRuntime.Fdt1.Project;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using Ralronex.Fdt100;

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions
{
    /// <summary>
    /// Common base for driver UI containers: the wait-for-end logic, progress counting, disposal,
    /// and a self reference held in the container's client references.
    /// </summary>
    internal abstract class DtmGuiContainerBase : BaseAspectsFdt1, IDisposable
    {
        private const int TimePerStep = 100;

        private readonly ITypeInfoProvider _typeInfoProvider;
        private readonly int _dtmId;
        private readonly ReferenceHolder _cmSelfReference;

        // Event which is set, when the DTM has been finished
        private DynamicWaitEvent _waitEvent;

        /// <summary>
        /// Progress signals counted by OnProgress and consumed by WaitForEnd. It is accessed only
        /// through Interlocked because the signals come from other threads.
        /// </summary>
        private int _counter;

        protected DtmGuiContainerBase(DtmFunctions dtmContainer, IDtm dtm, ITypeInfoProvider typeInfoProvider, int dtmId)
            : base(dtmContainer)
        {
            IsDisposed = false;
            DtmContainer = dtmContainer;
            DtmObject = dtm;
            _typeInfoProvider = typeInfoProvider;
            _dtmId = dtmId;
            DtmId = DtmContainer.DtmId;

            _cmSelfReference = new ReferenceHolder(DtmContainer.ClientReferences, this, "gui container dtm function is referenced by type manager function object");
        }

        ~DtmGuiContainerBase()
        {
            try
            {
                Dispose(false);
            }
            catch (Exception)
            {
            }
        }

        #region [ Public Properties ]

        public bool IsDisposed { get; private set; }

        #endregion [ Public Properties ]

        #region [ Protected Properties ]

        public string InvokeId { get; protected set; }

        protected IDtm DtmObject { get; private set; }

        protected DtmFunctions DtmContainer { get; private set; }

        protected string DtmId { get; private set; }

        #endregion [ Protected Members ]

        #region [ IDisposable Members ]

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion [ IDisposable Members ]

        #region [ Public Methods ]

        public void MakeWaitHandle()
        {
            _waitEvent = DtmContainer.CreateWaitEvent();
        }

        /// <summary>
        /// Waits in 100 ms steps while pumping messages, and the step budget restarts on every
        /// progress signal. For example, a value of 5000 gives 50 steps, about five seconds without
        /// progress. Steps do not count down while a user dialog is open.
        /// </summary>
        public void WaitForEnd(bool isForced)
        {
            DtmFunctions functions = DtmContainer;

            // Progress seen before this wait must not extend it.
            Interlocked.Exchange(ref _counter, 0);
            int timeOut = _dtmId / TimePerStep;
            int counter = timeOut;

            do
            {
                var isSet = _waitEvent.Wait(TimePerStep);

                if (isSet)
                {
                    // The handle is cleared so a late OnApplicationClosed does not set a stale
                    // event.
                    _waitEvent = null;
                    return;
                }

                if (functions == null || !functions.HasOpenUserDialog)
                {
                    --counter;
                }

                if (Interlocked.Exchange(ref _counter, 0) > 0)
                {
                    // Any progress signal resets the counter.
                    // We are waiting a specific time since to last
                    // progress was seen.
                    counter = timeOut;
                }

                Utility.HandleWindowsMessages();
            }
            while (counter > 0);

            // A timeout without force throws and keeps the container registered. With force it is
            // logged and the container is removed.
            if (!isForced)
            {
                throw new RuntimeFrameException(this, Resources.DtmContainerResources.DTMActiveXContainer017);
            }
            LogEvent(LogEventTypeEnum.Warning, Resources.DtmContainerResources.DTMActiveXContainer018);

            DtmContainer.RemoveUserInterfaceContainerFromList(this);
        }

        /// <summary>
        /// The event is read into a local because WaitForEnd may clear the field concurrently.
        /// </summary>
        public void OnApplicationClosed()
        {
            var waitEvent = _waitEvent;
            if (waitEvent != null)
            {
                waitEvent.Set();
            }
            // Graphical elements are not able to use Unregister(). 
            // They have to free their resourvces as soon as possible, otherwise the dtm distructor doesn't stop
            // the process when the stop signal is send by the environment. This is only a case for Gui objects. 

            ReleaseResources();        //free the Dtm object (which should be a UI fuction)  and the main function
        }

        public abstract void RequestFocus();

        protected abstract void ReleaseResources();

        internal void OnProgress()
        {
            Interlocked.Increment(ref _counter);
        }

        #endregion [ Public Methods ]

        #region [ IDisposable Members ]

        /// <summary>
        /// Subclasses must log before calling this, because clearing DtmContainer disables logging.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            // Setting the DtmContainer to null tells the BaseAspectsFdt1 base class that
            // the object can't use and logging functionality anymore. To guarantee a consistent
            // behaviour please log the information before setting the DTMContainer to null.

            DtmObject = null;
            DtmContainer = null;            //CM Container class
            _cmSelfReference.Dispose();         //delete me from the list of objects which should be destroyed after connect is called the last time

            IsDisposed = true;
        }

        #endregion [ IDisposable Members ]
    }
}
