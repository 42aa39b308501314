/*
 * Forwards static-function calls to m_fdt3StaticFunction2: cancelling an execution, and starting
 * or finishing a release. BeginRelease wraps the progress callback with
 * CallbackAdapterFactory.Wrap. EndRelease takes the IAsyncResult that BeginRelease returned.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Exceptions;
using Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    internal partial class Fdt3StaticFunction2Adapter : IStaticFunction2
    {
        public void CancelExecute(IAsyncResult ar)
        {
            m_fdt3StaticFunction2.CancelExecute(ar);
        }

        public IAsyncResult BeginRelease(ProgressCallback progressCallback, AsyncCallback callback, object state)
        {
            return m_fdt3StaticFunction2.BeginRelease(CallbackAdapterFactory.Wrap(progressCallback), callback, state);
        }

        public void EndRelease(IAsyncResult ar)
        {
            m_fdt3StaticFunction2.EndRelease(ar);
        }
    }
}
