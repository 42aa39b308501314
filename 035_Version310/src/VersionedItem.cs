/// <summary>
/// Pairs a stream item with a version number that StreamItemGroup compares against the stored block
/// version. The group writes its highest item version, and when reading it reads an item only if
/// that item's version is at most the stored one. The holder constructor takes the holder's current
/// StreamItem once.
/// </summary>
internal sealed class VersionedItem
{
    private MelmeNix.Runtime.Persistence.Version310.StreamSerialization.IStreamItem streamItem;

    private int version;

    public VersionedItem(MelmeNix.Runtime.Persistence.Version310.StreamSerialization.IStreamItem item, int version)
    {
        this.SetStreamItem(item);
        this.SetVersion(version);
    }

    public VersionedItem(MelmeNix.Runtime.Persistence.Version310.StreamSerialization.IStreamItemHolder holder, int version)
    {
        this.SetStreamItem(holder.StreamItem);
        this.SetVersion(version);
    }

    public MelmeNix.Runtime.Persistence.Version310.StreamSerialization.IStreamItem GetStreamItem()
    {
        return this.streamItem;
    }

    private void SetStreamItem(MelmeNix.Runtime.Persistence.Version310.StreamSerialization.IStreamItem value)
    {
        this.streamItem = value;
    }

    public int GetVersion()
    {
        return this.version;
    }

    private void SetVersion(int value)
    {
        this.version = value;
    }
}
