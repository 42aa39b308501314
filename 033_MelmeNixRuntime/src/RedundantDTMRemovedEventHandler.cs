/*
 * Handler for a removed redundant DTM, given by system tags and channel path.
 */
namespace MelmeNix.Runtime
{
    public delegate void RedundantDTMRemovedEventHandler(object sender, string dtmSystemTag, string parentSystemTag, string channelPath);
}
