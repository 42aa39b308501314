namespace MelmeNix.Runtime.Callbacks
{
    public interface ICustomBusAddressProviderFdt3
    {
    }
}
