using System;
using System.Collections.Generic;
using System.Collections;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;

using Fdt;
using Fdt.Dtm;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Persistence.Version310.StreamSerialization;
using RuntimeFrame.Interfaces;


namespace MelmeNix.Runtime.Persistence.Version310
{
  /// <summary>
  /// Project Engineering Data.
  /// </summary>
  public sealed class ProjectEngineeringData : EngineeringDataBase
  {
    /// <summary>
    /// Root Devices.
    /// </summary>
    private readonly ValueSerializer<string> rootDevices;

    /// <summary>
    /// Device Icons.
    /// </summary>
    private readonly StreamItemSerializer<IconEntry> deviceIcons;

    /// <summary>
    /// Serialization Manager.
    /// </summary>
    private readonly StreamItemGroup manager;

    /// <summary>
    /// Device Icon Mapping
    /// </summary>
    private readonly Dictionary<string, Icon> deviceIconsMap;

    /// <summary>
    /// Sync Lock Object.
    /// </summary>
    private readonly Object _syncLock;


    /// <summary>
    /// Initializes a new instance of the ProjectEngineeringData class.
    /// </summary>
    public ProjectEngineeringData()
    {
      // The icon and root-device serializers are created before the group so GetStreamItems hands
      // it live instances, not nulls; the group reads into these same objects.
      deviceIcons = new StreamItemSerializer<IconEntry>();
      rootDevices = new ValueSerializer<string>();
      // Version 1 is the only item version registered, so GetMaxVersion caps what Deserialize
      // accepts.
      manager = new StreamItemGroup("DataVersionNumber", GetStreamItems());
      deviceIconsMap = new Dictionary<string, Icon>();
      _syncLock = new Object();
    }


    /// <summary>
    /// Gets a list mapping device id to an icon.
    /// </summary>
    /// <value>A list mapping device ids as key to Icon objects.</value>
    public SortedList DeviceIcons
    {
      // Specified so that the user does not modify the underlying list directly, he should use the AddIcon and GetIcon methods.
      get
      {
        // Wraps a fresh dictionary copy, so edits to the returned list never reach deviceIconsMap;
        // changes go through AddIcon instead.
        return new SortedList(CopyIcons());
      }
    }

    /// <summary>
    /// Gets a list of node ids of the root devices of the project.
    /// </summary>
    /// <value>A list of root node ids.</value>
    public IList<string> RootNodes
    {
      // Returns the serializer itself rather than a copy, so callers edit the same list that
      // deserialization fills.
      get { return rootDevices; }
    }

    /// <summary>
    /// Serialize.
    /// </summary>
    /// <exception cref="InvalidOperationException">Always, this data version is read only.</exception>
    public byte[] Serialize()
    {
      // This format is read-only: every Serialize call throws, and the text passed is an
      // identifier, not a message.
      throw new InvalidOperationException("89E4202FC525482CB7873E08A34A33E9");
    }

    /// <summary>
    /// Deserialize.
    /// </summary>
    /// <param name="data">Serialized version of the ProjectEngineeringData object.</param>
    public void Deserialize(byte[] data)
    {
      Deserialize(data, new TypeBindingPolicy());
    }

    /// <summary>
    /// Deserialize.
    /// </summary>
    /// <param name="data">Serialized version of the ProjectEngineeringData object.</param>
    /// <param name="bindingPolicy">The policy to use for trusting types during deserialization.</param>
    public void Deserialize(byte[] data, TypeBindingPolicy bindingPolicy)
    {
      int serializedDataVersion;
      // The version header is checked before any item is read, so unreadable or foreign data fails
      // with a read exception instead of a partial load.
      if (!manager.TryReadVersion(data, bindingPolicy, out serializedDataVersion)) 
      {
        throw new EngineeringDataReadException(null, StringResources2.GetResourceString6());
      }
      // Data written by a newer format than the registered items support is refused rather than
      // half-read.
      if (serializedDataVersion > manager.GetMaxVersion())
      {
        string message = string.Format(StringResources2.GetResourceString7(), manager.GetMaxVersion(), serializedDataVersion);
        throw new EngineeringDataReadException(null, message);
      }
      manager.DeserializeFromBytes(data, bindingPolicy);
      // The map is rebuilt only after all items have loaded, because GetIcon and CopyIcons read
      // the map, not deviceIcons.
      UpdateMap();
    }

    // INTERNAL

    /// <summary>
    /// Gets a copy of the device icon dictionary.
    /// </summary>
    /// <returns>the device icon dictionary.</returns>
    internal Dictionary<string, Icon> CopyIcons()
    {
      // Copies under the lock so a concurrent AddIcon or UpdateMap cannot change the dictionary
      // while it is enumerated. Only the dictionary is new; the Icon objects are the same
      // references.
      lock (_syncLock)
      {
        // Die Wertetypen Icon werden bei der Abfrage ueber einen Getter/Itemindex direkt per ReferenceCopy uebergeben,
        // daher muessten wir in beiden Faellen die ueber die Dictionary vorgesehene Funktionaltiaet
        // bekommen der geklonten Icons selbst implementieren -> Vorteile gegenueber SortedList zwecklos.
        return deviceIconsMap.ToDictionary(a => a.Key, a => a.Value);
      }
    }

    /// <summary>
    /// Gets the icon associated with the device.
    /// </summary>
    /// <param name="deviceId">Device id associated with the icon (usually an instance node id)</param>
    /// <returns>An Icon object associated with the device with the id given.</returns>
    internal Icon GetIcon(string deviceId)
    {
      lock (_syncLock)
      {
        Icon icon;
        // A device with no icon yields null rather than an exception; callers must handle null.
        if (deviceIconsMap.TryGetValue(deviceId, out icon))
        {
          return icon;
        }
        return null;
      }
    }

    /// <summary>
    /// Adds the device icon.
    /// </summary>
    /// <param name="instanceNodeId">Instance node id for which the icon should be set.</param>
    /// <param name="icon">Icon object.</param>
    /// <returns>False if an icon is already set for the instance node id.</returns>
    internal bool AddIcon(string instanceNodeId, Icon icon)
    {
      // Null and empty ids get different exception types so callers can tell a missing id from a
      // blank one.
      if (string.IsNullOrEmpty(instanceNodeId))
      {
        if (instanceNodeId == string.Empty)
        {
          throw new ArgumentException(Strings.CurrentInvariant, "instanceNodeId");
        }
        else
        {
          throw new ArgumentNullException("instanceNodeId");
        }
      }
      if (icon == null)
      {
        throw new ArgumentNullException("icon");
      }
      lock (_syncLock)
      {
        // The first icon for an id wins; a duplicate returns false and leaves the stored icon in
        // place.
        if (deviceIconsMap.ContainsKey(instanceNodeId))
        {
          return false;
        }
        // Icons added here go only into the map, not into deviceIcons, and a later Deserialize
        // clears them.
        deviceIconsMap.Add(instanceNodeId, icon);
        return true;
      }
    }

    // PRIVATE

    /// <summary>
    /// Get items.
    /// </summary>
    /// <returns>The stream items to serialize.</returns>
    private IEnumerable<VersionedItem> GetStreamItems()
    {
      return new List<VersionedItem>
             {
               new VersionedItem(rootDevices, 1),
               new VersionedItem(deviceIcons, 1)
             };
    }

    /// <summary>
    /// Update map.
    /// </summary>
    private void UpdateMap()
    {
      lock (_syncLock)
      {
        // Clearing first makes the map mirror only the loaded entries. A duplicate device id in
        // the stream makes Add throw.
        deviceIconsMap.Clear();
        foreach (var deviceIconInfo in deviceIcons)
        {
          // An entry stored with an empty icon byte array loads as a null icon and is kept in the
          // map under its id.
          deviceIconsMap.Add(deviceIconInfo.GetName(), deviceIconInfo.GetIcon());
        }
      }
    }

    /// <summary>
    /// Information about an Icon item in DeviceIcons list of the project.
    /// </summary>
    private sealed class IconEntry : IStreamItem
    {
      /// <summary>
      /// Icon to set for the device.
      /// </summary>
      private Icon _icon;

      /// <summary>
      /// Instance Node Id of the corresponding device.
      /// </summary>
      private string _deviceId;

      // PUBLIC

      /// <summary>
      /// Initializes a new instance of IconEntry
      /// </summary>
      public IconEntry()
      {
      }

      /// <summary>
      /// Initializes a new instance of IconEntry.
      /// </summary>
      /// <param name="deviceId">Instance node ID of the corresponding device.</param>
      /// <param name="icon">Icon to be set for this device.</param>
      public IconEntry(string deviceId, Icon icon)
      {
        // The id is set before the icon, so a Changed handler raised by SetIcon already sees the
        // id.
        SetName(deviceId);
        SetIcon(icon);
      }

      /// <summary>
      /// Occurs when the stream item's data changed.
      /// </summary>
      public event Action Changed;

      /// <summary>
      /// Occurs when the stream item has been loaded.
      /// </summary>
      public event Action Loaded;

      /// <summary>
      /// Gets the ID of the device this instance refers to (for example a device tag, instance node id etc.).
      /// </summary>
      public string GetName()
      {
        return _deviceId;
      }

      /// <summary>
      /// Sets the ID of the device this instance refers to (for example a device tag, instance node id etc.).
      /// </summary>
      /// <param name="id">The id to set.</param>
      private void SetName(string id)
      {
        _deviceId = id;
      }

      /// <summary>
      /// Gets the Icon of the Device.
      /// </summary>
      public Icon GetIcon()
      {
        return _icon;
      }

      /// <summary>
      /// Sets the Icon of this instance.
      /// </summary>
      /// <param name="icon">The Icon to set.</param>
      public void SetIcon(Icon icon)
      {
        _icon = icon;
        OnChanged();
      }

      /// <summary>
      /// Serializes the object.
      /// </summary>
      /// <param name="formatter">the formatter that is responsible for serialization.</param>
      /// <param name="s">target stream of serialization process</param>
      public void Serialize(IFormatter formatter, Stream s)
      {
        formatter.Serialize(s, GetName());

        // A null icon is written as an empty array, so the read side always finds a byte array
        // after the name.
        formatter.Serialize(s, IconToByteArray(_icon));
      }

      /// <summary>
      /// Deserializes the object.
      /// </summary>
      /// <param name="formatter">the formatter that is responsible for deserialization.</param>
      /// <param name="s">source stream of deserialization process.</param>
      public void Deserialize(IFormatter formatter, Stream s)
      {
        Deserialize(formatter, s, new TypeBindingPolicy());
      }

      /// <summary>
      /// Deserializes the object.
      /// </summary>
      /// <param name="formatter">the formatter that is responsible for deserialization.</param>
      /// <param name="s">source stream of deserialization process.</param>
      /// <param name="bindingPolicy">The type binding policy to use for trusting types in the serialized data.</param>
      public void Deserialize(IFormatter formatter, Stream s, TypeBindingPolicy bindingPolicy)
      {
        // Reads in the same order Serialize writes: the name first, then the icon bytes.
        SetName((string)formatter.Deserialize(s));

        var temp = (byte[])formatter.Deserialize(s); // Load as byte array and then convert to icon
        // Assigns the field directly instead of calling SetIcon, so loading raises Loaded but
        // never Changed.
        _icon = ByteArrayToIcon(temp);

        OnLoaded();
      }

      // PRIVATE

      /// <summary>
      /// Converts Icon to a Byte-Array.
      /// </summary>
      /// <param name="input">Icon to Convert.</param>
      /// <returns>byte array with the from given icon.</returns>
      private static byte[] IconToByteArray(Icon input)
      {
        if (input == null)
        {
          // The empty array marks "no icon"; ByteArrayToIcon maps it back to null.
          return new byte[0];
        }
        using (var ms = new MemoryStream())
        {
          input.Save(ms);
          return ms.ToArray();
        }
      }

      /// <summary>
      /// Converts a Byte-Array to an Icon.
      /// </summary>
      /// <param name="input">Byte array to convert.</param>
      /// <returns>icon from the byte array.</returns>
      private static Icon ByteArrayToIcon(byte[] input)
      {
        // Null or empty input means no icon was stored, so the result is null rather than a failed
        // Icon construction.
        if (input == null || input.Length<=0)
        {
          return null;
        }
        using (var stream = new MemoryStream(input))
        {
          return new Icon(stream);
        }
      }

      /// <summary>
      /// Fires the Changed event.
      /// </summary>
      private void OnChanged()
      {
        // The delegate is copied first so a handler removed on another thread between the check
        // and the call cannot cause a null invocation.
        Action temp = Changed;
        if (temp != null)
        {
          temp();
        }
      }

      /// <summary>
      /// Fires the Loaded Event.
      /// </summary>
      private void OnLoaded()
      {
        Action temp = Loaded;
        if (temp != null)
        {
          temp();
        }
      }
    }
  }
}
