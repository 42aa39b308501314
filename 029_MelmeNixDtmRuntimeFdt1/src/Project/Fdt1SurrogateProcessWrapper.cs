#region using directives

using System.Diagnostics;
using Interop.NativeUtilities;
using System.Threading;
using MelmeNix.Runtime.Utilities;

#endregion

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// This class wrapps a surrogate NativeSurrogateController and surrogate process.
    /// </summary>
    internal class Fdt1SurrogateProcessWrapper : MelmeNix.DtmRuntime.Surrogate.IFdt1SurrogateProcess
    {
        #region private fields

        /// <summary>
        /// The filter is registered in the constructor and revoked on shutdown, so each wrapper
        /// owns exactly one registration at a time.
        /// </summary>
        private MessageFilter _messageFilter = null;
        private Process _surrogateProcess;
        private IFdt1SurrogateController _surrogateController;

        #endregion

        #region internal methods and properties

        /// <summary>
        /// Initializes a new instance of the <see cref="Fdt1SurrogateProcessWrapper"/> class.
        /// </summary>
        /// <param name="surrogateController">The surrogate Controller.</param>
        /// <param name="surrogateProcess">The surrogate Process.</param>
        internal Fdt1SurrogateProcessWrapper(IFdt1SurrogateController surrogateController, Process surrogateProcess)
        {
            this.SurrogateController = surrogateController;
            this.SurrogateProcess = surrogateProcess;
            this.RegisterMessageFilter();
        }

        #endregion

        #region public properties 

        /// <summary>
        /// Gets or sets the surrogate process.
        /// </summary>
        /// <value>
        /// The surrogate process.
        /// </value>
        public Process SurrogateProcess
        {
            get => this._surrogateProcess;
            set => this._surrogateProcess = value;
        }

        /// <summary>
        /// Gets or sets the surrogate controller.
        /// </summary>
        /// <value>
        /// The surrogate controller.
        /// </value>
        public IFdt1SurrogateController SurrogateController
        {
            get => this._surrogateController;
            set => this._surrogateController = value;
        }
        #endregion

        #region public methods

        /// <summary>
        /// Stops the surrogate process.
        /// </summary>
        /// <param name="async">True to run the process exit wait asynchronously/don't block calling thread, false to
        /// perform process exit wait on current/calling thread and block until process exits</param>
        public void Shutdown(bool async = false)
        {            
            // wrapper: local param
            IFdt1SurrogateController controller = this.SurrogateController;
            Process process = this.SurrogateProcess;

            // The controller is cleared before release so later users such as
            // RegisterPrivateInterface see null and skip this surrogate.
            this.SurrogateController = null;
            ComObjectHelper.FinalReleaseComObject(controller);
            this.RevokeMessageFilter();

            WaitCallback action = (object state) =>            {                
                if (process != null)
                {
                    // Releasing the controller is expected to let the surrogate end; after 60000
                    // ms it is killed.
                    process.WaitForExit(60000);  // Wait until the surrogate process is really terminated
                    if (!process.HasExited)
                    {
                        //Kill the surrogate process if it was not terminated in the time frame
                        process.Kill();
                    }
                }
            };

            if (async)
            {
                // Async mode returns at once and leaves the wait and any kill to a thread pool
                // thread.
                ThreadPool.QueueUserWorkItem(action);
            }
            else
            {
                action(null);
            }            
        }

        #endregion

        #region private methods

        private void RegisterMessageFilter()
        {            
            // =========================================
            // Message filter defined? => use it
            // This is required for DTMs using secondary COM servers
            // Messages go thru here before to be processed
            // =========================================
            if (this._messageFilter == null)
            {
                // create a Message filter
                this._messageFilter = new MessageFilter();
            }

            // register the message filter
            this._messageFilter.Register();
        }

        private void RevokeMessageFilter()
        {
            // =========================================
            // Message filter defined? => unregister it
            // =========================================
            if (this._messageFilter != null)
            {
                this._messageFilter.Revoke();
                this._messageFilter = null;
            }
        }
        #endregion
    }
}
