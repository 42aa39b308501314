/*
 * Wraps an FDT 2.0 progress callback so that its reports pass through this adapter's Progress
 * method.
 */
using System;

namespace MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter
{
    #region FDT 2.0
    partial class ProgressCallbackAdapter
    {
        public ProgressCallbackAdapter(Fdt.ProgressCallback progress)
        {
            this.progress = progress;
        }


        /// <summary>
        /// This property is internal, so only code in this assembly can get the wrapping delegate.
        /// </summary>
        internal Fdt.ProgressCallback ProgressCallback
        {
            get
            {
                return new Fdt.ProgressCallback(this.Progress);
            }
        }
    }
    #endregion FDT 2.0
}
