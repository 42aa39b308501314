using System;
using System.Collections.Generic;
using System.IO;

using Fdt;
using MmSoftware.BinarySerialization;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Persistence.Version310.StreamSerialization;
using RuntimeFrame.Interfaces;


namespace MelmeNix.Runtime.Persistence.Version310
{
  /// <summary>
  /// Topology Node Engineering Data
  /// </summary>
  public sealed class TopologyNodeEngineeringData : EngineeringDataBase
  {
    /// <summary>
    /// The type of the node.
    /// </summary>
    private readonly SafeStreamValue<TopologyNodeType> type;

    /// <summary>
    /// The id of the node.
    /// </summary>
    private readonly SafeStreamValue<string> nodeId;

    /// <summary>
    /// IDs of all child nodes.
    /// </summary>
    private readonly ValueSerializer<string> childNodes;

    /// <summary>
    /// IDs of all parent nodes.
    /// </summary>
    private readonly ValueSerializer<string> parentNodes;

    /// <summary>
    /// ChannelIDs changed to type string.
    /// </summary>
    private readonly ValueSerializer<string> channelIDs;

    /// <summary>
    /// Labels of all parent nodes.
    /// </summary>
    private readonly ValueSerializer<string> channelLabels;

    /// <summary>
    /// ChannelId of current node.
    /// </summary>
    private readonly SafeStreamValue<string> channelCaption;

    /// <summary>
    /// The supported communication protocols.
    /// </summary>
    private readonly StreamItemValue<BusCategory[]> supportedProtocols;

    /// <summary>
    /// Stream item group used to read the versioned data format.
    /// </summary>
    private StreamItemGroup _version;

    /// <summary>
    /// Initializes a new instance of the TopologyNodeEngineeringData class.
    /// </summary>
    public TopologyNodeEngineeringData()
    {
      type = new SafeStreamValue<TopologyNodeType>();
      nodeId = new SafeStreamValue<string>();
      childNodes = new ValueSerializer<string>();
      parentNodes = new ValueSerializer<string>();
      channelIDs = new ValueSerializer<string>();
      channelLabels = new ValueSerializer<string>();
      channelCaption = new SafeStreamValue<string>();
      // Starts from an empty array so SupportedProtocols never returns null before data is loaded.
      supportedProtocols = new StreamItemValue<BusCategory[]>(new BusCategory[0]);
    }

    /// <summary>
    /// Initializes a new instance of the TopologyNodeEngineeringData class.
    /// </summary>
    /// <param name="nodeId">The ID of the node.</param>
    public TopologyNodeEngineeringData(string nodeId)
      : this()
    {
      // Only the id is set; type, lists and caption stay at their defaults until Deserialize fills
      // them.
      this.nodeId.SetValue(nodeId);
    }

    /// <summary>
    /// Gets or sets the type of the topology node.
    /// </summary>
    public TopologyNodeType Type
    {
      get 
      {
        return type.GetValue();
      }
      set 
      {
        type.SetValue(value);
        // Raises the change notification with a fixed key whenever Type is assigned; the other
        // setters here raise none.
        OnDataChanged("EDT_1141");
      }
    }

    /// <summary>
    /// Gets the id of the node.
    /// </summary>
    public string NodeId
    {
      get 
      {
        return nodeId.GetValue(); 
      }
    }

    /// <summary>
    /// Gets a list of IDs of all child nodes.
    /// (Is loaded from topology file)
    /// </summary>
    public IList<string> ChildNodes
    {
      get 
      {
        return childNodes;
      }
    }

    /// <summary>
    /// Gets a list of IDs of all parent nodes.
    /// (Is loaded from topology file)
    /// </summary>
    public IList<string> ParentNodes
    {
      get 
      {
        return parentNodes; 
      }
    }

    /// <summary>
    /// Gets a list of ChannelIDs of all child nodes.
    /// </summary>
    public IList<string> ChannelIDs
    {
      get 
      {
        return channelIDs;
      }
    }

    /// <summary>
    /// Gets a list of Labels of all child nodes.
    /// </summary>
    public IList<string> ChannelLabels
    {
      get 
      {
        return channelLabels;
      }
    }

    /// <summary>
    /// Gets or sets the channelId of current node.
    /// (Is loaded from topology file)
    /// </summary>
    public string ChannelCaption
    {
      get
      {
        return channelCaption.GetValue();
      }
      set
      {
        channelCaption.SetValue(value);
      }
    }

    /// <summary>
    /// Gets or sets the supported protocols by the node.
    /// </summary>
    public BusCategory[] SupportedProtocols
    {
      get
      {
        return supportedProtocols.GetValue();
      }
      set
      {
        supportedProtocols.SetValue(value);
      }
    }

    /// <summary>
    /// Serialize.
    /// </summary>
    /// <exception cref="InvalidOperationException">Always, this data version is read only.</exception>
    public byte[] Serialize()
    {
      throw new InvalidOperationException("89E4202FC525482CB7873E08A34A33E9");
    }

    /// <summary>
    /// Deserializes the object.
    /// </summary>
    /// <param name="data">the serialized version of the TopologyNodeEngineeringData object.</param>
    public void Deserialize(byte[] data)
    {
      Deserialize(data, new TypeBindingPolicy());
    }

    /// <summary>
    /// Deserializes the object.
    /// </summary>
    /// <param name="data">the serialized version of the TopologyNodeEngineeringData object.</param>
    /// <param name="bindingPolicy">The policy to use for trusting types in the serialized data.</param>
    public void Deserialize(byte[] data, TypeBindingPolicy bindingPolicy)
    {
      using (var mainStream = new MemoryStream(data))
      {
        var formatter = new MmBinaryFormatter();
        // Restricts the formatter to types from these assemblies plus TopologyNodeType; any other
        // type in the stream is not bound.
        formatter.TypeWhiteList.AddTrustedAssembly(typeof(FdtDatatype<>).Assembly.FullName, true, simple: true);
        formatter.TypeWhiteList.AddTrustedAssembly("Persistence.TopologyNodeData", true, simple: true);
        formatter.TypeWhiteList.AddTrustedAssembly("MelmeNix.Runtime", true, simple: true);
        formatter.TypeWhiteList.AddTrustedType(typeof(TopologyNodeType), true);

        // Maps the old full name of TopologyNodeType, under either assembly name, onto the current
        // type so older data still binds.
        formatter.TypeWhiteList.AddTrustedTypeMapping("RuntimeFrame.Utilities.TopologyNodeType",
          "Persistence.TopologyNodeData", true, typeof(TopologyNodeType));
        formatter.TypeWhiteList.AddTrustedTypeMapping("RuntimeFrame.Utilities.TopologyNodeType", "MelmeNix.Runtime", true, typeof(TopologyNodeType));

        // The first value read picks the layout: an int means the versioned group format, the
        // string "DataVersionNumber" means the inline format.
        object typeIndicator = formatter.Deserialize(mainStream);

        if (typeIndicator is int)
        {
          // The group is built lazily on the first versioned read and reused by later calls on
          // this instance.
          if (_version == null)
          {
            _version = new StreamItemGroup("DataVersionNumber", GetStreamItems());
          }
          int serializedDataVersion;
          // Reads from the whole byte array again, not from mainStream, because the group parses
          // its own header.
          if (!_version.TryReadVersion(data, bindingPolicy, out serializedDataVersion))
          {
            throw new EngineeringDataReadException(null, StringResources2.GetResourceString6());
          }
          if (serializedDataVersion > _version.GetMaxVersion())
          {
            string message = string.Format(StringResources2.GetResourceString7(), _version.GetMaxVersion(), serializedDataVersion);
            throw new EngineeringDataReadException(null, message);
          }
          // This layout has no channelLabels item, so labels stay empty after this branch.
          _version.DeserializeFromBytes(data, bindingPolicy);
        }
        else if (typeIndicator is string && "DataVersionNumber".Equals(typeIndicator.ToString()))
        {
          // The inline layout keeps a version 1 block; any other number is refused.
          int innerDataVersion = (int)formatter.Deserialize(mainStream);
          if (innerDataVersion != 1)
          {
            string message = string.Format(StringResources2.GetResourceString7(), 1, innerDataVersion);
            throw new EngineeringDataReadException(null, message);
          }
          // Fields are read in exactly the order written. channelLabels is not in this block; it
          // comes in the optional version 2 tail.
          type.Deserialize(formatter, mainStream, bindingPolicy);
          nodeId.Deserialize(formatter, mainStream, bindingPolicy);
          childNodes.Deserialize(formatter, mainStream, bindingPolicy);
          parentNodes.Deserialize(formatter, mainStream, bindingPolicy);
          channelIDs.Deserialize(formatter, mainStream, bindingPolicy);
          channelCaption.Deserialize(formatter, mainStream, bindingPolicy);
          supportedProtocols.Deserialize(formatter, mainStream, bindingPolicy);

          // Bytes left after the version 1 block mean a version 2 tail. The test uses Length - 1,
          // so one stray trailing byte is not taken as a tail.
          if (mainStream.Position < mainStream.Length - 1)
          {
            innerDataVersion = (int)formatter.Deserialize(mainStream);
            if (innerDataVersion != 2)
            {
              string message = string.Format(StringResources2.GetResourceString7(), 2, innerDataVersion);
              throw new EngineeringDataReadException(null, message);
            }
            channelLabels.Deserialize(formatter, mainStream, bindingPolicy);
          }
          else
          {
            // Backward compatibility: the IDs are used as labels
            foreach (string label in channelIDs)
            {
              // Labels are appended, not replaced, so each label list matches channelIDs one to
              // one when the object is fresh.
              channelLabels.Add(label);
            }
          }
        }
        else
        {
          // Any other leading value is an unknown layout and is rejected.
          throw new NotSupportedException(string.Format(Fdt.Strings.CurrentInvariant, "DataVersionNumber", typeIndicator));
        }
      }
    }

    /// <summary>
    /// Get items.
    /// </summary>
    /// <returns>The stream items to deserialize.</returns>
    private IEnumerable<VersionedItem> GetStreamItems()
    {
      // The order must match the stored layout, since the group reads its items in this sequence.
      return new List<VersionedItem>
             {
               new VersionedItem(type, 1),
               new VersionedItem(nodeId, 1),
               new VersionedItem(childNodes, 1),
               new VersionedItem(parentNodes, 1),
               new VersionedItem(channelIDs, 1),
               new VersionedItem(channelCaption, 1),
               new VersionedItem(supportedProtocols, 1)
             };
    }
  }
}
