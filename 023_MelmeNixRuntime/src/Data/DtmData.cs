/*
 * Keeps one DTM instance's engineering data (identity, device type info, bus addresses, child
 * mapping, migration state) and its lazily opened instance dataset on top of a database record.
 * Property setters write into an engineering-data object, whose change events, like those of the
 * dataset, are forwarded as OnDataChanged notifications. Serialize, Deserialize, LoadData and
 * SaveData are the overrides through which the base class moves bytes and custom attributes to and
 * from the record. The current bus address string is shared state, updated by the FDT1, FDT2 and
 * FDT3 address paths.
 */
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.Network;
using Fdt.Frame;
using Fdt.Frame.Storage;
using System;
using System.Collections.Generic;
using System.Linq;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Persistence.Version400;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.ComponentImplementation.Data;

namespace MelmeNix.Runtime.Data
{
  internal class DtmData : DatabaseInteractor, IDisposable, IDtmData, IFlushable, ILockable, ICustomizable, IDtmDataFdt1, IDtmDataFdt2, IDtmDataFdt3
  {
    /// <summary>
    /// Replaced whole by Deserialize, so its change subscription must be made again each time it is
    /// swapped.
    /// </summary>
    private DtmEngineeringData m_EngineeringData;
    /// <summary>
    /// Stays null when only the protected constructor runs; PersistentData passes it on to the
    /// Dataset as is.
    /// </summary>
    private readonly string m_PersistenceTag;
    /// <summary>
    /// Created on first PersistentData access and disposed in DisposeInternal.
    /// </summary>
    private Dataset m_Dataset;
    /// <summary>
    /// Parsed once in the constructor from the initial DtmId; later DtmId assignments do not change
    /// it.
    /// </summary>
    private readonly Guid m_SystemTag;
    private string m_CurrentBusAddressString;
    private bool m_IsEngineeringData;
    private MigrationInfo m_MigrationInfo;

    public DtmData(IDataInfoProvider helper, IDTMRecord2 record, string persistenceTag)
      : this(helper, record)
    {
      this.m_PersistenceTag = persistenceTag;
    }

    protected DtmData(IDataInfoProvider helper, IDTMRecord2 record)
      : base(helper, record)
    {
      // Without a record a fresh Guid string becomes the id, so ParseGuidTag below still gets a
      // non-null value.
      string dtmId = record != null ? record.DTMID : Guid.NewGuid().ToString();
      this.m_EngineeringData = new DtmEngineeringData()
      {
        DtmId = dtmId,
        XmlParameterTag = string.Empty
      };
      // Subscribes to the new engineering data before anything can change it, so edits are
      // forwarded from the start.
      this.ConnectDataStructures();
      this.m_SystemTag = DtmData.ParseGuidTag(this.DtmId);
    }

    public ICustomAttributes CustomAttributes
    {
      get
      {
        ICustomAttributes customAttributes = this.GetCustomAttributes();
        return customAttributes;
      }
    }

    public string DtmId
    {
      get
      {
        return this.m_EngineeringData.DtmId;
      }
      set
      {
        this.m_EngineeringData.DtmId = value;
      }
    }

    public Guid SystemTag
    {
      get
      {
        return this.m_SystemTag;
      }
    }

    public string XmlParameterTag
    {
      get
      {
        return this.m_EngineeringData.XmlParameterTag;
      }
      set
      {
        this.m_EngineeringData.XmlParameterTag = value;
      }
    }

    public BusAddress[] BusAddressFdt1
    {
      get
      {
        BusAddress[] busAddressesFdt1 = this.m_EngineeringData.BusAddressesFdt1;
        // The getter has a side effect: with exactly one stored address and no current string yet,
        // that address becomes current.
        if (string.IsNullOrEmpty(this.CurrentBusAddressString) && busAddressesFdt1 != null && busAddressesFdt1.Length == 1)
          this.CurrentBusAddressString = busAddressesFdt1[0].BusAddressString;
        return busAddressesFdt1;
      }
      set
      {
        // A single non-null new address becomes current before any comparison, even if the later
        // merge returns without storing.
        if (value != null && value.Length == 1 && value[0] != null)
          this.CurrentBusAddressString = value[0].BusAddressString;
        BusAddress[] busAddressesFdt1 = this.m_EngineeringData.BusAddressesFdt1;
        // With nothing stored yet, the new array is taken as is, with no comparison.
        if (busAddressesFdt1 == null || busAddressesFdt1.Length == 0)
        {
          this.m_EngineeringData.BusAddressesFdt1 = value;
        }
        else
        {
          // Clearing with null also clears the current address string.
          if (value == null)
          {
            this.CurrentBusAddressString = string.Empty;
            this.m_EngineeringData.BusAddressesFdt1 = null;
          }
          else
          {
            // One-to-one case: the new single entry replaces the stored one directly, unless it is
            // null, which leaves everything unchanged.
            if (busAddressesFdt1.Length == 1 && value.Length == 1)
            {
              if (value[0] == null)
                return;
              this.CurrentBusAddressString = value[0].BusAddressString;
              this.m_EngineeringData.BusAddressesFdt1 = value;
            }
            else
            {
              // Multi-entry merge: each stored entry is keyed by a hash of its bus information XML
              // with every known address blanked out, so entries that differ only in their address
              // get equal keys.
              bool addressesChanged = false;
              Dictionary<int, BusAddress> storedAddressesByHash = new Dictionary<int, BusAddress>();
              foreach (BusAddress busAddress in busAddressesFdt1)
              {
                if (busAddress != null)
                {
                  // Blanks the entry's own address, then every new and every stored address, so
                  // the key does not depend on which addresses appear in the XML.
                  string blankedXml = busAddress.BusInformationXml.Replace(n.dz(-838665566) + busAddress.BusAddressString + n.dz(-838665566), n.dz(-838665510));
                  foreach (BusAddress otherAddress in value)
                  {
                    if (otherAddress != null)
                      blankedXml = blankedXml.Replace(n.dz(-838665566) + otherAddress.BusAddressString + n.dz(-838665566), n.dz(-838665510));
                  }
                  foreach (BusAddress otherAddress in busAddressesFdt1)
                  {
                    if (otherAddress != null)
                      blankedXml = blankedXml.Replace(n.dz(-838665566) + otherAddress.BusAddressString + n.dz(-838665566), n.dz(-838665510));
                  }
                  // The factory's neutral form is hashed, not the raw XML, so XML that the factory
                  // maps to the same neutral form gets the same key.
                  string neutralXml = ((IBaseAspects) this.Helper).IocContainer.Resolve<IDtmRuntimeFactoryFdt1>(true).GetNeutralFormOfXml(blankedXml);
                  int hashCode = neutralXml.GetHashCode();
                  // When two stored entries share a key, the first one is kept.
                  if (!storedAddressesByHash.ContainsKey(hashCode))
                    storedAddressesByHash.Add(hashCode, busAddress);
                }
              }
              int? replacedIndex = new int?();
              // Stops at the first new entry that has no structural match or whose address
              // differs; a match carries over the stored active addressesChanged first.
              foreach (BusAddress busAddress in value)
              {
                if (busAddress != null)
                {
                  // Same blanking and hashing as for stored entries, so the keys of new and stored
                  // entries can be compared.
                  string blankedXml = busAddress.BusInformationXml.Replace(n.dz(-838665566) + busAddress.BusAddressString + n.dz(-838665566), n.dz(-838665510));
                  foreach (BusAddress otherAddress in value)
                  {
                    if (otherAddress != null)
                      blankedXml = blankedXml.Replace(n.dz(-838665566) + otherAddress.BusAddressString + n.dz(-838665566), n.dz(-838665510));
                  }
                  foreach (BusAddress otherAddress in busAddressesFdt1)
                  {
                    if (otherAddress != null)
                      blankedXml = blankedXml.Replace(n.dz(-838665566) + otherAddress.BusAddressString + n.dz(-838665566), n.dz(-838665510));
                  }
                  string neutralXml = ((IBaseAspects) this.Helper).IocContainer.Resolve<IDtmRuntimeFactoryFdt1>(true).GetNeutralFormOfXml(blankedXml);
                  int hashCode = neutralXml.GetHashCode();
                  BusAddress storedAddress;
                  if (storedAddressesByHash.TryGetValue(hashCode, out storedAddress))
                  {
                    // The active flag is copied onto the new entry before the address check, even
                    // when the loop then goes on to the next entry.
                    busAddress.IsActiveBusAddress = storedAddress.IsActiveBusAddress;
                    if (storedAddress.BusAddressString.Equals(busAddress.BusAddressString))
                      continue;
                  }
                  // storedAddress is null after a failed TryGetValue, so replacedIndex is only set
                  // when a structural match has a different address.
                  if (storedAddress != null)
                    replacedIndex = new int?(Array.IndexOf<BusAddress>(busAddressesFdt1, storedAddress));
                  addressesChanged = true;
                  break;
                }
              }
              // If every non-null new entry matched a stored one with the same address, the stored
              // array is kept and nothing is written.
              if (!addressesChanged)
                return;
              BusAddress[] busAddressArray;
              // A single new entry replaces only its matched slot and keeps the other stored
              // entries. Example: stored [A, B], new [B'] matching B with a different address
              // gives replacedIndex 1 and result [A, B'].
              if (value.Length == 1 && replacedIndex.HasValue)
              {
                List<BusAddress> list = new List<BusAddress>(busAddressesFdt1);
                list[replacedIndex.Value] = value[0];
                busAddressArray = list.ToArray();
              }
              else
                busAddressArray = value;
              // The first entry flagged active becomes current; if none is flagged, the current
              // string stays as it was.
              foreach (BusAddress busAddress in busAddressArray)
              {
                if (busAddress.IsActiveBusAddress)
                {
                  this.CurrentBusAddressString = busAddress.BusAddressString;
                  break;
                }
              }
              this.m_EngineeringData.BusAddressesFdt1 = busAddressArray;
            }
          }
        }
      }
    }

    public DtmCategory DtmCategory
    {
      get
      {
        return this.m_EngineeringData.DtmCategory;
      }
    }

    public FDTVersion FdtVersion
    {
      get
      {
        return this.m_EngineeringData.FdtVersion;
      }
    }

    public ITypeInfoProvider DeviceTypeInfo
    {
      get
      {
        return this.m_EngineeringData.DeviceTypeInfo;
      }
    }

    public ITypeInfoProvider OriginalDeviceTypeInfo
    {
      get
      {
        return this.m_EngineeringData.OriginalDeviceTypeInfo;
      }
    }

    public IDataset PersistentData
    {
      get
      {
        // Returns null without a database record; otherwise opens the Dataset once from the
        // record's instance data and forwards its internal change event.
        if (this.DbRecord == null)
          return null;
        if (this.m_Dataset == null)
        {
          IDTMRecord2 dbRecord = (IDTMRecord2) this.DbRecord;
          this.m_Dataset = new Dataset(dbRecord.InstanceData, this.m_PersistenceTag, ((IBaseAspects) this.Helper).UserInformation, this.Helper.AccessMode);
          this.m_Dataset.DataChangedInternal += new EventHandler(this.OnDataChangedInternal);
        }
        return this.m_Dataset;
      }
    }

    public Dictionary<TopologyNode, TopologyNode> ChildIdMapping
    {
      get
      {
        // Converts in both directions between tag pairs and node pairs; an empty map is stored and
        // returned as null.
        return DtmData.GetDictionaryNodesFromTags(this.m_EngineeringData.ChildTagMap);
      }
      set
      {
        this.m_EngineeringData.ChildTagMap = DtmData.GetDictionaryFromNodes(value);
      }
    }

    public IReadOnlyCollection<BusProtocol> ActiveProtocols
    {
      get
      {
        return this.m_EngineeringData.ActiveProtocols;
      }
      set
      {
        this.m_EngineeringData.ActiveProtocols = value;
      }
    }

    public IEnumerable<string> Fdt1BusInformationXmlNodes
    {
      get
      {
        return this.m_EngineeringData.Fdt1BusInformationXmlNodes;
      }
      set
      {
        this.m_EngineeringData.Fdt1BusInformationXmlNodes = value;
      }
    }

    public bool HasActiveTransaction
    {
      get
      {
        // Without an opened dataset there can be no transaction, so the dataset is not opened here
        // just to ask.
        if (this.m_Dataset != null)
          return this.m_Dataset.HasActiveTransaction;
        return false;
      }
    }

    public string CurrentBusAddressString
    {
      get
      {
        return this.m_CurrentBusAddressString;
      }
      set
      {
        this.m_CurrentBusAddressString = value;
      }
    }

    protected bool IsEngineeringData
    {
      get
      {
        return this.m_IsEngineeringData;
      }
    }

    public override void Flush()
    {
      // The flag is set before base.Flush runs, and this class only ever sets it to true.
      this.SetIsEngineeringData(true);
      base.Flush();
    }

    private void SetIsEngineeringData(bool isEngineeringData)
    {
      this.m_IsEngineeringData = isEngineeringData;
    }

    public void InitalizeDeviceTypeInfo(ITypeInfoProvider typeInfo)
    {
      this.m_EngineeringData.DeviceTypeInfo = typeInfo;
    }

    public void UpdateActiveDeviceTypeInfo(ITypeInfoProvider typeInfo)
    {
      // The old type info's major version is read before it is replaced, because the migration
      // check compares old with new.
      ITypeInfoProvider deviceTypeInfo = this.m_EngineeringData.DeviceTypeInfo;
      int major = deviceTypeInfo.SupportedFDTVersion.Major;
      this.m_EngineeringData.DeviceTypeInfo = typeInfo;
      // Migrates only when moving from major version 1 to a different major version; then the FDT1
      // dataset entry is moved under the old ProgId and the state is marked Migrated.
      if (major != 1 || typeInfo.SupportedFDTVersion.Major == major)
        return;
      this.MigrateDtmIdPersistenceLocation(((ITypeInfoProviderFdt1) deviceTypeInfo).DtmProgId);
      this.SetMigrationState(MigrationInfo.Migrated);
    }

    public void SetFdt2BusAddress(Guid protocolId, AddressInfo address)
    {
      ITrackingChangeList<AddressInfo> busAddressesFdt2 = this.m_EngineeringData.BusAddressesFdt2;
      // Replaces the entry with the same protocol id or appends one. The current address is taken
      // only when there is exactly one protocol with exactly one device address; otherwise it is
      // left unchanged.
      busAddressesFdt2.ReplaceOrAddItem(ai => ai.ProtocolId == protocolId, address);
      if (busAddressesFdt2.Count != 1 || busAddressesFdt2[0].DeviceAddresses.Count != 1)
        return;
      this.CurrentBusAddressString = busAddressesFdt2[0].DeviceAddresses[0].Address;
    }

    public AddressInfo GetFdt2BusAddress(Guid protocolId)
    {
      // Returns Clone() of the first entry with the protocol id, or null when there is none.
      return this.m_EngineeringData.BusAddressesFdt2.FirstOrDefault<AddressInfo>(a => a.ProtocolId == protocolId)?.Clone();
    }

    public void SetFdt3BusAddress(Guid protocolId, AddressInfo address)
    {
      ITrackingChangeList<AddressInfo> busAddressesFdt3 = this.m_EngineeringData.BusAddressesFdt3;
      // Same replace-or-add and single-address rule as the FDT2 setter, applied to the FDT3 list.
      busAddressesFdt3.ReplaceOrAddItem(ai => ai.ProtocolId == protocolId, address);
      if (busAddressesFdt3.Count != 1 || busAddressesFdt3[0].DeviceAddresses.Count != 1)
        return;
      this.CurrentBusAddressString = busAddressesFdt3[0].DeviceAddresses[0].Address;
    }

    public AddressInfo GetFdt3BusAddress(Guid protocolId)
    {
      // Returns Clone() of the first FDT3 entry with the protocol id, or null when there is none.
      return this.m_EngineeringData.BusAddressesFdt3.FirstOrDefault<AddressInfo>(a => a.ProtocolId == protocolId)?.Clone();
    }

    public void RefreshTypeInfoFromDtmCatalog(ITypeInfoProvider typeInfoProvider)
    {
      this.m_EngineeringData.DeviceTypeInfo = typeInfoProvider;
    }

    public MigrationInfo MigrationInfo
    {
      get
      {
        return this.m_MigrationInfo;
      }
    }

    private void SetMigrationState(MigrationInfo migrationState)
    {
      this.m_MigrationInfo = migrationState;
    }

    public void ResetMigrationState()
    {
      this.SetMigrationState(MigrationInfo.NotMigrated);
    }

    public byte[] ReadFdt1Dataset()
    {
      IDataSubset dataSubset;
      // Opens PersistentData, which is null without a record; returns null when the FDT1 entry is
      // absent.
      if (this.PersistentData.InstanceData.TryGetValue(n.dz(-838665522), out dataSubset))
        return dataSubset.ReadData();
      return null;
    }

    public void WriteFdt1Dataset(byte[] data)
    {
      // The add-or-overwrite runs inside one dataset transaction, which is closed with true.
      this.PersistentData.StartTransaction();
      if (!this.PersistentData.InstanceData.ContainsKey(n.dz(-838665522)))
        this.PersistentData.InstanceData.Add(n.dz(-838665522), data);
      else
        this.PersistentData.InstanceData[n.dz(-838665522)].WriteData(data);
      this.PersistentData.CloseTransaction(true);
    }

    public bool ImportedButNotStarted
    {
      get
      {
        // The flag is kept only as the presence of a custom attribute, whose value is an empty
        // string.
        return this.CustomAttributes.Exists(n.dz(-838665703));
      }
      set
      {
        // Adds or removes the attribute only when its presence differs from the requested value,
        // so repeated sets do nothing.
        if (value && !this.CustomAttributes.Exists(n.dz(-838665703)))
          this.CustomAttributes.Add(n.dz(-838665703), string.Empty, true);
        else if (!value && this.CustomAttributes.Exists(n.dz(-838665703)))
          this.CustomAttributes.Remove(n.dz(-838665703));
      }
    }

    protected override void DisposeInternal()
    {
      // Releases the COM record and nulls it, so PersistentData returns null after disposal.
      if (this.DbRecord != null)
      {
        ComObjectHelper.ReleaseComObject(this.DbRecord);
        this.DbRecord = null;
      }
      if (this.m_Dataset == null)
        return;
      this.m_Dataset.Dispose();
      this.m_Dataset = null;
    }

    protected override void LoadData(out byte[] engineeringData)
    {
      engineeringData = ((IDTMRecord2) this.DbRecord).LoadEngineeringData();
    }

    protected override void SaveData(byte[] engineeringData)
    {
      ((IDTMRecord2) this.DbRecord).SaveEngineeringData(engineeringData);
    }

    protected override void LoadData(out string customAttributes)
    {
      customAttributes = ((IDTMRecord2) this.DbRecord).LoadCustomAttributes();
    }

    protected override void SaveData(string customAttributes)
    {
      ((IDTMRecord2) this.DbRecord).SaveCustomAttributes(customAttributes);
    }

    protected override byte[] Serialize()
    {
      return this.m_EngineeringData.Serialize();
    }

    protected override void Deserialize(byte[] engineeringData)
    {
      // The deserialized object replaces the one whose DataChanged was subscribed, so
      // ConnectDataStructures must run again for the new one.
      this.m_EngineeringData = DtmEngineeringData.Deserialize(engineeringData, ((IBaseAspects) this.Helper).IocContainer);
      this.ConnectDataStructures();
    }

    private static Guid ParseGuidTag(string tag)
    {
      // A null tag throws ArgumentNullException; text that fails the Guid format check throws
      // FormatException with the tag in the message.
      if (tag == null)
        throw new ArgumentNullException(n.dz(-838665676));
      if (!GuidConverter.CheckGuidFormat(tag))
        throw new FormatException(n.dz(-838665681) + tag + n.dz(-838665652));
      return GuidConverter.StringToGuid(tag);
    }

    private static Dictionary<Guid, Guid> GetDictionaryFromNodes(IEnumerable<KeyValuePair<TopologyNode, TopologyNode>> dictionary)
    {
      if (dictionary == null)
        return null;
      // Keys and values become the nodes' DtmSystemTag; duplicate key tags make ToDictionary throw
      // ArgumentException, and an empty result is returned as null.
      Dictionary<Guid, Guid> tags = Enumerable.ToDictionary<KeyValuePair<TopologyNode, TopologyNode>, Guid, Guid>(dictionary, pair => pair.Key.DtmSystemTag, pair => pair.Value.DtmSystemTag);
      if (tags.Count == 0)
        return null;
      return tags;
    }

    private static Dictionary<TopologyNode, TopologyNode> GetDictionaryNodesFromTags(IEnumerable<KeyValuePair<Guid, Guid>> dictionary)
    {
      if (dictionary == null)
        return null;
      // Rebuilds nodes that carry only the tag, with the other constructor arguments null; an
      // empty map gives null.
      Dictionary<TopologyNode, TopologyNode> nodes = Enumerable.ToDictionary<KeyValuePair<Guid, Guid>, TopologyNode, TopologyNode>(dictionary, pair => new TopologyNode(pair.Key, null, null, null), pair => new TopologyNode(pair.Value, null, null, null));
      if (nodes.Count == 0)
        return null;
      return nodes;
    }

    private void ConnectDataStructures()
    {
      this.m_EngineeringData.DataChanged += new DataChangedEventHandler(this.OnDataChangedInternal);
    }

    private void MigrateDtmIdPersistenceLocation(string fdt1DtmCanonicalName)
    {
      IDataset persistentData = this.PersistentData;
      IDataSubsetDictionary instanceData = persistentData.InstanceData;
      // An empty instance dataset needs no migration. A non-empty one must hold the FDT1 entry,
      // otherwise InvalidOperationException is thrown.
      if (!((IEnumerable<KeyValuePair<string, IDataSubset>>) instanceData).Any<KeyValuePair<string, IDataSubset>>())
        return;
      if (!instanceData.ContainsKey(n.dz(-838665522)))
        throw new InvalidOperationException(n.dz(-838665623));
      IDataSubset dataSubset = instanceData[n.dz(-838665522)];
      string key = n.dz(-838665298);
      byte[] data = dataSubset.ReadData();
      string persistenceNameKey = fdt1DtmCanonicalName;
      // Copy and removal share one transaction: the data is added under the new key with the old
      // canonical name as its persistence name, then the old entry is removed.
      persistentData.StartTransaction();
      instanceData.Add(key, data, persistenceNameKey);
      instanceData.Remove(n.dz(-838665522));
      persistentData.CloseTransaction(true);
    }

    private void OnDataChangedInternal(object sender, EventArgs e)
    {
      // Events without a property name are forwarded with an empty string.
      this.OnDataChanged(string.Empty);
    }

    private void OnDataChangedInternal(object sender, string propertyName)
    {
      // Engineering-data changes forward the name of the changed property.
      this.OnDataChanged(propertyName);
    }
  }
}
