namespace MelmeNix.Runtime.Callbacks
{
    public interface ICustomBusAddressFdt3
    {
    }
}
