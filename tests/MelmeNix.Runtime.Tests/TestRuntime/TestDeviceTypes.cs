using System;
using System.Collections.Generic;
using System.Linq;
using MelmeNix.Runtime;

namespace MelmeNix.Runtime.Tests.TestRuntime
{
    /// <summary>
    /// The device types the test runtime "installs": a bus master (communication DTM) with one channel for the
    /// test bus and room for two devices, a gateway from the test bus to a sub bus, a device of the test bus and a
    /// device of the sub bus.
    /// </summary>
    public static class TestDeviceTypes
    {
        public static readonly BusProtocol TestBus = new BusProtocol(new Guid("0F3B5C4E-8A1D-4E2B-9C7A-0D1E2F3A4B01"), "Test bus");
        public static readonly BusProtocol SubBus = new BusProtocol(new Guid("0F3B5C4E-8A1D-4E2B-9C7A-0D1E2F3A4B02"), "Sub bus");

        public static readonly TestDeviceType Master = new TestDeviceType(
            new Guid("5A4E0C11-0000-4000-8000-000000000001"), "Test bus master", Fdt.Dtm.DtmCategory.Communication,
            new BusProtocol[0], new[] { TestBus }, channelCapacity: 2);

        public static readonly TestDeviceType Gateway = new TestDeviceType(
            new Guid("5A4E0C11-0000-4000-8000-000000000002"), "Test gateway", Fdt.Dtm.DtmCategory.Gateway,
            new[] { TestBus }, new[] { SubBus }, channelCapacity: 8);

        public static readonly TestDeviceType Device = new TestDeviceType(
            new Guid("5A4E0C11-0000-4000-8000-000000000003"), "Test device", Fdt.Dtm.DtmCategory.Device,
            new[] { TestBus }, new BusProtocol[0], channelCapacity: 0, identTypeId: "0x07");

        public static readonly TestDeviceType SubDevice = new TestDeviceType(
            new Guid("5A4E0C11-0000-4000-8000-000000000004"), "Test sub bus device", Fdt.Dtm.DtmCategory.Device,
            new[] { SubBus }, new BusProtocol[0], channelCapacity: 0, identTypeId: "0x08");

        public static IReadOnlyList<TestDeviceType> All { get; } = new[] { Master, Gateway, Device, SubDevice };

        /// <summary>The channel id of the DTMs that have a channel.</summary>
        public const string ChannelId = "Channel1";

        public static TestDeviceType Find(Guid id)
        {
            return All.FirstOrDefault(t => t.Id == id);
        }
    }

    /// <summary>A device type of the test runtime.</summary>
    public sealed class TestDeviceType
    {
        /// <summary>The manufacturer id in the identifications of the test devices.</summary>
        public const string IdentManufacturer = "0x42";

        public TestDeviceType(Guid id, string name, Fdt.Dtm.DtmCategory category, BusProtocol[] required, BusProtocol[] supported, int channelCapacity, string identTypeId = null)
        {
            IdentTypeId = identTypeId;
            Id = id;
            Name = name;
            Category = category;
            Required = required;
            Supported = supported;
            ChannelCapacity = channelCapacity;
        }

        public Guid Id { get; }

        public string Name { get; }

        public Fdt.Dtm.DtmCategory Category { get; }

        public BusProtocol[] Required { get; }

        public BusProtocol[] Supported { get; }

        /// <summary>The device type id in the device's identification (null: the type has none).</summary>
        public string IdentTypeId { get; }

        /// <summary>How many child DTMs the channel takes (0: no channel).</summary>
        public int ChannelCapacity { get; }
    }
}
