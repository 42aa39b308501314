/*
 * Contract for data objects that can be flushed and refreshed.
 */
namespace MelmeNix.Runtime.Data
{
    internal interface IFlushable
    {
        void Flush();
        void Refresh();
    }
}
