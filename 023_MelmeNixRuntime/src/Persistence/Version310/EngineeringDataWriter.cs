using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using Fdt;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Persistence.Version310.StreamSerialization;
using MmSoftware.BinarySerialization;

namespace MelmeNix.Runtime.Persistence.Version310
{
    /// <summary>
    /// Writes project and topology node engineering data in the 3.1.0 stream format that 035's
    /// <see cref="ProjectEngineeringData"/> and <see cref="TopologyNodeEngineeringData"/> read (their own Serialize
    /// refuses: the classes are the format's readers). The layouts are the ones those readers expect:
    /// <list type="bullet">
    /// <item>project: the stream item group "DataVersionNumber", version 1: root node ids, then the device icons
    /// (each its id and the icon's bytes, an empty array for none);</item>
    /// <item>topology node: the inline layout "DataVersionNumber", 1, type, node id, child ids, parent ids,
    /// channel ids, channel caption, supported protocols, then the version 2 tail 2, channel labels.</item>
    /// </list>
    /// </summary>
    internal static class EngineeringDataWriter
    {
        private const string Signature = "DataVersionNumber";

        public static byte[] Write(ProjectEngineeringData data)
        {
            if (data == null)
            {
                throw new ArgumentNullException(nameof(data));
            }

            var rootNodes = new ValueSerializer<string>();
            rootNodes.SetItems(data.RootNodes.ToList());
            var icons = new StreamItemSerializer<IconItem>();
            icons.SetItems(data.CopyIcons().Select(entry => new IconItem(entry.Key, entry.Value)).ToList());

            var group = new StreamItemGroup(Signature, new[] { new VersionedItem(rootNodes, 1), new VersionedItem(icons, 1) });
            return group.SerializeToBytes();
        }

        public static byte[] Write(TopologyNodeEngineeringData data)
        {
            if (data == null)
            {
                throw new ArgumentNullException(nameof(data));
            }

            using (var stream = new MemoryStream())
            {
                var formatter = new MmBinaryFormatter();
                formatter.TypeWhiteList.AddTrustedAssembly(typeof(FdtDatatype<>).Assembly.FullName, true, simple: true);
                formatter.TypeWhiteList.AddTrustedAssembly("MelmeNix.Runtime", true, simple: true);

                formatter.Serialize(stream, Signature);
                formatter.Serialize(stream, 1);
                new SafeStreamValue<TopologyNodeType>(data.Type).Serialize(formatter, stream);
                new SafeStreamValue<string>(data.NodeId).Serialize(formatter, stream);
                List(data.ChildNodes).Serialize(formatter, stream);
                List(data.ParentNodes).Serialize(formatter, stream);
                List(data.ChannelIDs).Serialize(formatter, stream);
                new SafeStreamValue<string>(data.ChannelCaption).Serialize(formatter, stream);
                new StreamItemValue<BusCategory[]>(data.SupportedProtocols ?? new BusCategory[0]).Serialize(formatter, stream);

                formatter.Serialize(stream, 2);
                List(data.ChannelLabels).Serialize(formatter, stream);
                return stream.ToArray();
            }
        }

        private static ValueSerializer<string> List(System.Collections.Generic.IEnumerable<string> items)
        {
            var list = new ValueSerializer<string>();
            list.SetItems(items.ToList());
            return list;
        }

        /// <summary>A device icon as the project data's icon list stores it: the id, then the icon's bytes.</summary>
        private sealed class IconItem : IStreamItem
        {
            private string name;
            private Icon icon;

            public IconItem()
            {
            }

            public IconItem(string name, Icon icon)
            {
                this.name = name;
                this.icon = icon;
            }

            public event Action Changed;

            public event Action Loaded;

            public void Serialize(IFormatter formatter, Stream stream)
            {
                formatter.Serialize(stream, name);
                byte[] bytes = new byte[0];
                if (icon != null)
                {
                    using (var iconStream = new MemoryStream())
                    {
                        icon.Save(iconStream);
                        bytes = iconStream.ToArray();
                    }
                }

                formatter.Serialize(stream, bytes);
            }

            public void Deserialize(IFormatter formatter, Stream stream)
            {
                Deserialize(formatter, stream, new TypeBindingPolicy());
            }

            public void Deserialize(IFormatter formatter, Stream stream, TypeBindingPolicy bindingPolicy)
            {
                name = (string)formatter.Deserialize(stream);
                var bytes = (byte[])formatter.Deserialize(stream);
                icon = bytes == null || bytes.Length == 0 ? null : new Icon(new MemoryStream(bytes));
                Loaded?.Invoke();
            }
        }
    }
}
