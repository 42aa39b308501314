/*
 * Enumerable process channel proxy collection, indexed by channel id or by position; Count is a
 * method, not a property.
 */
using System.Collections;

namespace MelmeNix.Runtime
{
    public interface IProcessChannelProxyList : IEnumerable
    {
        IProcessChannelProxy this[string channelId] { get; }
        IProcessChannelProxy this[int index] { get; }
        int Count();
    }
}
