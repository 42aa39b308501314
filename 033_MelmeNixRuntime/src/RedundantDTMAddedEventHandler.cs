/*
 * Handler for an added redundant DTM, given by system tags and channel path.
 */
namespace MelmeNix.Runtime
{
    public delegate void RedundantDTMAddedEventHandler(object sender, string dtmSystemTag, string parentSystemTag, string channelPath);
}
