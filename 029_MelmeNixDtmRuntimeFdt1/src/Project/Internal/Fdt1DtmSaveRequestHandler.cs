using System;
using MelmeNix.DtmRuntime.Fdt1.Resources;

namespace MelmeNix.DtmRuntime.Fdt1.Project.Internal
{
    /// <summary>
    /// Collapses save requests made while delay references are held into one save, run when the
    /// last reference is released.
    /// </summary>
    internal class Fdt1DtmSaveRequestHandler
    {
        #region Fields

        /// <summary>
        /// The action which is executed to save data.
        /// </summary>
        private readonly Action saveAction;

        /// <summary>
        /// Lockobject.
        /// </summary>
        private readonly object syncRoot;

        /// <summary>
        /// An helper class to manage one delay save request for different sources.
        /// </summary>
        private readonly Referencer referencer;

        /// <summary>
        /// If true save is done after Referencer has no more referencer.
        /// </summary>
        private bool saveRequested;

        #endregion

        #region Constructor

        /// <summary>
        /// Default Constructor.
        /// </summary>
        /// <param name="saveAction">The action to use to save data.</param>
        public Fdt1DtmSaveRequestHandler(Action saveAction)
        {
            if (saveAction == null)
            {
                throw new ArgumentNullException(Locals.LocStringFdt1.DtmContainer_Fdt1SaveRequest_Constructor_ForAll);
            }

            this.saveAction = saveAction;
            this.syncRoot = new object();
            this.referencer = new Referencer(this.syncRoot);
        }
        #endregion

        #region Methods

        /// <summary>
        /// Requests a data save which is executed calling the <see cref="saveAction"/>.
        /// </summary>
        public void SaveRequest()
        {
            bool save = false;
            lock (this.syncRoot)
            {
                // While any delay reference is held the request is only recorded; repeated
                // requests still cause a single later save.
                if (this.referencer.HasReference)
                {
                    this.saveRequested = true;
                    return;
                }

                // The save action runs outside the lock, so a save that calls back into this
                // handler cannot deadlock on the lock.
                save = true;
            }


            if (save)
            {
                this.saveAction();
            }
        }

        /// <summary>
        /// Starts a delay save request, which is only executed if there is no other reference left in the <see cref="referencer"/>.
        /// </summary>
        /// <param name="obj">The obectusing the feature.</param>
        /// <param name="reason">Reason why this feature is needed.</param>
        /// <returns>The <see cref="Guid"/> of the saved reference.</returns>
        public Guid StartDelaySaveRequests(object obj, string reason = null)
        {
            return this.referencer.Register(obj, reason);
        }

        /// <summary>
        /// Stops the delay save request.
        /// If there is no reference left the save action is triggered if a save action was required.
        /// </summary>
        /// <param name="reference">The reference that is to be released.</param>
        public void StopDelaySaveRequests(Guid reference)
        {
            bool save = false;
            lock (this.syncRoot)
            {
                // The save runs only when no reference is left and a save was requested, and the
                // flag is cleared under the lock so only one caller performs it.
                if (!this.referencer.Unregister(reference) && this.saveRequested)
                {
                    save = true;
                    this.saveRequested = false;
                }
            }

            if (save)
            {
                this.saveAction();
            }
        }
        #endregion
    }
}
