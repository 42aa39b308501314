// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmRedundancyEvents.
namespace Ralronex.Fdt100
{
    public interface IDtmRedundancyEvents
    {
        bool OnAddedRedundantChild(string deviceTag, string channelTag);
        bool OnRemovedRedundantChild(string deviceTag, string channelTag);
    }
}
