 /*
  * Re-exposes a progress callback delegate from the Fdt namespace as an Fdt.Interfaces progress
  * callback. Each report is passed to the wrapped delegate after its payload is cast from TOut to
  * TIn, and the wrapped delegate's return value is handed back.
  */
 using Fdt = Fdt.Interfaces;
 using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter
{
    internal partial class ProgressCallbackAdapter<TOut, TIn>
    {
        public ProgressCallbackAdapter(Fdt2.ProgressCallback<TIn> @as)
        {
            adaptedInterface = @as;
        }

        internal Fdt.ProgressCallback<TOut> ProgressCallback
        {
            get
            {
                // Every read of this property builds a new delegate, and each one closes over the
                // same wrapped callback.
                return new Fdt.ProgressCallback<TOut>(
                (progressInfo) =>
                 {
                    // The cast goes through object so the generic types can be converted. If the
                    // runtime payload is not a TIn, it throws InvalidCastException when the
                    // callback is invoked, not when the delegate is built.
                    return adaptedInterface.Invoke((TIn)(object)progressInfo);
                 });
            }
        }
    }
}
