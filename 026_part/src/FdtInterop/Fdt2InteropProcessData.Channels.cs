using Ralronex.Fdt100;

namespace MelmeNix.Runtime.FdtInterop
{
    /// <summary>
    /// The other half of the process data of an FDT 1.2 DTM (023's FdtInterop/Fdt2InteropProcessData.cs): a channel of
    /// the DTM's channel collection by its id.
    /// </summary>
    partial class Fdt2InteropProcessData
    {
        private static IFdtChannel GetFdtChannel(IFdtChannelCollection channelCollection, string channelId)
        {
            if (channelCollection == null)
            {
                return null;
            }

            object index = channelId;
            return channelCollection.get_Item(ref index);
        }
    }
}
