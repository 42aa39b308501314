/*
 * Cancels and completes process image validation on ou. EndValidateProcessImage returns ou's
 * boolean result for the given IAsyncResult without change.
 */
using System;
using Fdt.Frame;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class ProcessImageValidationAdapter : IProcessImageValidation
    {
        public void CancelValidateProcessImage(IAsyncResult asyncResult)
        {
            ou.CancelValidateProcessImage(asyncResult);
        }

        public bool EndValidateProcessImage(IAsyncResult asyncResult)
        {
            return ou.EndValidateProcessImage(asyncResult);
        }
    }
}
