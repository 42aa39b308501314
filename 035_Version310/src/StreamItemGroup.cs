/*
 * Stores a fixed, ordered set of versioned stream items as one block: a signature string, an int
 * equal to the highest item version, then each item's payload in list order. Reading checks
 * signature and version first, then reads only items whose version does not exceed the stored one,
 * so item order and versions must match between writing and reading. Item Changed events are
 * forwarded as the group's Changed, and Loaded fires after a successful read.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;

internal sealed class StreamItemGroup : MelmeNix.Runtime.Persistence.Version310.StreamSerialization.IStreamItem
{
    private readonly string signature;
    private readonly ReadOnlyCollection<VersionedItem> items;
    public StreamItemGroup(string signature, IEnumerable<VersionedItem> items)
    {
        this.signature = signature;
        this.items = new List<VersionedItem>(items).AsReadOnly();

        foreach (var item in this.items)
            item.GetStreamItem().Changed += new Action(this.OnItemChanged);
    }

    public event Action Changed;

    public event Action Loaded;

    public int GetMaxVersion()
    {
        // An empty group reports version 0; for items at versions 1, 1 and 3 the result is 3.
        return this.items.Count == 0 ? 0 : this.items.Max(item => item.GetVersion());
    }

    public static bool MatchesSignature(byte[] data, string expectedSignature, MelmeNix.Runtime.BackwardCompatible.TypeBindingPolicy policy)
    {
        try
        {
            // Only the first serialized object is read and compared with the expected signature; a
            // non-string first object or any formatter exception yields false.
            using var stream = new MemoryStream(data);

            var formatter = new MmSoftware.BinarySerialization.MmBinaryFormatter();
            // Each formatter built in this class gets the same three assemblies added to its
            // TypeWhiteList: the one holding FdtDatatype and two more named by resource lookups.
            formatter.TypeWhiteList.AddTrustedAssembly(typeof(Fdt.FdtDatatype<>).Assembly.FullName, true, true);
            formatter.TypeWhiteList.AddTrustedAssembly(StringResources.GetString(732793247), true, true);
            formatter.TypeWhiteList.AddTrustedAssembly(StringResources.GetString(732792949), true, true);

            return formatter.Deserialize(stream) as string == expectedSignature;
        }
        catch (Exception)
        {
            return false;
        }
    }

    public byte[] SerializeToBytes()
    {
        using var stream = new MemoryStream();

        var formatter = new MmSoftware.BinarySerialization.MmBinaryFormatter();
        formatter.TypeWhiteList.AddTrustedAssembly(typeof(Fdt.FdtDatatype<>).Assembly.FullName, true, true);
        formatter.TypeWhiteList.AddTrustedAssembly(StringResources.GetString(732793247), true, true);
        formatter.TypeWhiteList.AddTrustedAssembly(StringResources.GetString(732792949), true, true);
        this.Serialize(formatter, stream);
        // ToArray copies the whole buffer regardless of the stream position, giving the complete
        // serialized block.
        stream.Flush();
        return stream.ToArray();
    }

    public void DeserializeFromBytes(byte[] data, MelmeNix.Runtime.BackwardCompatible.TypeBindingPolicy policy)
    {
        using var stream = new MemoryStream(data);

        var formatter = new MmSoftware.BinarySerialization.MmBinaryFormatter();
        formatter.TypeWhiteList.AddTrustedAssembly(typeof(Fdt.FdtDatatype<>).Assembly.FullName, true, true);
        formatter.TypeWhiteList.AddTrustedAssembly(StringResources.GetString(732793247), true, true);
        formatter.TypeWhiteList.AddTrustedAssembly(StringResources.GetString(732792949), true, true);

        this.Deserialize(formatter, stream, policy);
    }

    public bool IsCompatible(byte[] data, MelmeNix.Runtime.BackwardCompatible.TypeBindingPolicy policy)
    {
        // Data written at an older or equal version is accepted; data written by a group with a
        // higher maximum version is not.
        return this.TryReadVersion(data, policy, out var version) && version <= this.GetMaxVersion();
    }

    public bool TryReadVersion(byte[] data, MelmeNix.Runtime.BackwardCompatible.TypeBindingPolicy policy, out int version)
    {
        version = 0;

        try
        {
            using var stream = new MemoryStream(data);

            var formatter = new MmSoftware.BinarySerialization.MmBinaryFormatter();
            formatter.TypeWhiteList.AddTrustedAssembly(typeof(Fdt.FdtDatatype<>).Assembly.FullName, true, true);
            formatter.TypeWhiteList.AddTrustedAssembly(StringResources.GetString(732793247), true, true);
            formatter.TypeWhiteList.AddTrustedAssembly(StringResources.GetString(732792949), true, true);

            // Both header values are read in order; a wrong signature, a non-string first object
            // or a non-int second object returns false and leaves version at 0.
            if (formatter.Deserialize(stream) is not string storedSignature || storedSignature != this.signature)
                return false;

            version = (int)formatter.Deserialize(stream);
        }
        catch (Exception)
        {
            return false;
        }

        return true;
    }

    public void Serialize(IFormatter formatter, Stream stream)
    {
        formatter.Serialize(stream, this.signature);

        // The written version is the group maximum rather than a per-item value, so a reader
        // learns which items were present when the block was written.
        var version = this.GetMaxVersion();
        formatter.Serialize(stream, version);

        foreach (var item in this.items)
            item.GetStreamItem().Serialize(formatter, stream);
    }

    public void Deserialize(IFormatter formatter, Stream stream)
    {
        // Uses a newly constructed default TypeBindingPolicy.
        this.Deserialize(formatter, stream, new MelmeNix.Runtime.BackwardCompatible.TypeBindingPolicy());
    }

    public void Deserialize(IFormatter formatter, Stream stream, MelmeNix.Runtime.BackwardCompatible.TypeBindingPolicy policy)
    {
        var storedSignature = (string)formatter.Deserialize(stream);

        if (storedSignature != this.signature)
            throw new NotSupportedException(StringResources.GetString(732791017) + this.signature + StringResources.GetString(732790925) + storedSignature + StringResources.GetString(732790975));

        var storedVersion = (int)formatter.Deserialize(stream);

        var maxVersion = this.GetMaxVersion();

        // With items at versions 1, 1 and 3, a stored version 4 throws NotSupportedException. A
        // stored version 2 reads the two version-1 items and skips the version-3 item, which keeps
        // its current state.
        if (storedVersion > maxVersion)
            throw new NotSupportedException(string.Format(StringResources.GetString(732790952), maxVersion, storedVersion));

        foreach (var item in this.items)
            if (item.GetVersion() <= storedVersion)
                item.GetStreamItem().Deserialize(formatter, stream, policy);

        this.RaiseLoaded();
    }

    private void RaiseChanged()
    {
        var handler = this.Changed;

        if (handler != null)
            handler();
    }

    private void RaiseLoaded()
    {
        var handler = this.Loaded;

        if (handler != null)
            handler();
    }

    private void OnItemChanged()
    {
        this.RaiseChanged();
    }
}
