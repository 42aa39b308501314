/*
 * Exposes the stream item that an implementing object holds.
 */
namespace MelmeNix.Runtime.Persistence.Version310.StreamSerialization
{
    public interface IStreamItemHolder
    {
        IStreamItem StreamItem { get; }
    }
}
