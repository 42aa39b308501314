 /*
  * Re-exposes a subscription callback delegate from the Fdt namespace as an Fdt.Interfaces
  * subscription callback. Each call passes the subscription id and data unchanged to the wrapped
  * delegate and returns its result.
  */
 using Fdt = Fdt.Interfaces;
 using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter
{
    internal partial class SubscriptionCallbackAdapter
    {
        public SubscriptionCallbackAdapter(Fdt2.Communication.SubscriptionCallback @as)
        {
            adaptedInterface = @as;
        }

        public Fdt.Communication.SubscriptionCallback SubscriptionCallback
        {
            get
            {
                // A fresh delegate is created on every get. No conversion is applied, because both
                // delegate shapes take the same arguments.
                return new Fdt.Communication.SubscriptionCallback(
                    (subscriptionId, data) =>
                    {
                        return adaptedInterface.Invoke(subscriptionId, data);
                    });
            }
        }
    }
}
