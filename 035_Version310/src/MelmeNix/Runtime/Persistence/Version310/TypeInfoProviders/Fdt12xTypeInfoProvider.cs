using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Xml;

using Fdt;
using Fdt.Dtm;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Persistence.Version310.Internal;
using MelmeNix.Runtime.Persistence.Version310.StreamSerialization;


namespace MelmeNix.Runtime.Persistence.Version310.TypeInfoProviders
{
  using HelpInfo = MelmeNix.Runtime.Persistence.Version310.Internal.HelpInfo;
  /// <summary>
  /// Fdt 1.2x device type provider
  /// </summary>
  [Serializable]
  public partial class Fdt12xTypeInfoProvider : TypeInfoProvider
  {
    /// <summary>
    /// The DTM's ProgId.
    /// </summary>
    private readonly SafeStreamValue<string> _dtmProgId;

    /// <summary>
    /// The device type info xml.
    /// </summary>
    private readonly SafeStreamValue<string> _typeInfoXml;

    /// <summary>
    /// The supported FDT version.
    /// </summary>
    private readonly SafeStreamValue<string> _supportedFdtVersion;

    /// <summary>
    /// The DTM category.
    /// </summary>
    private readonly SafeStreamValue<DtmCategory> _dtmCategory;

    /// <summary>
    /// The serialization format.
    /// </summary>
    private readonly StreamItemGroup _format;

    /// <summary>
    /// The device icon name.
    /// </summary>
    private string _deviceIconName;

    /// <summary>
    /// The device icon.
    /// </summary>
    private System.Drawing.Icon _deviceIcon;

    /// <summary>
    /// The device icons of the device type.
    /// </summary>
    private DtmDeviceIcons _icons;

    /// <summary>
    /// The bitmaps of the device definition.
    /// </summary>
    private BitmapCollection _bitmaps;

    /// <summary>
    /// The supported data format infos.
    /// </summary>
    private DataSetFormat[] _supportedDataFormatInfos;

    /// <summary>
    /// The device classification.
    /// </summary>
    private DTMClassification _classification;

    /// <summary>
    /// Creates an instance of a Fdt12xTypeInfoProvider.
    /// </summary>
    /// <param name="dtmType">Variant of Dtm.</param>
    /// <param name="dtmProgId">The DTM COM-Object's ProgId.</param>
    /// <param name="xmlInfo">The Fdt12x type info xml.</param>
    /// <param name="fdtVersion">Version of the Fdt implementation.</param>
    internal Fdt12xTypeInfoProvider(DtmCategory dtmType, string dtmProgId, string xmlInfo, FDTVersion fdtVersion) : this()
    {
      // Null and empty ProgIds get separate exceptions so the two cases stay distinguishable.
      if (string.IsNullOrEmpty(dtmProgId))
      {
        if (dtmProgId == null)
        {
          throw new ArgumentNullException("dtmProgId", StringResources2.GetResourceString5());
        }
        throw new ArgumentException(StringResources2.GetResourceString2(), "dtmProgId");
      }

      if (xmlInfo == null)
      {
        // The parameter name given is "deviceTypeInfo", not "xmlInfo".
        throw new ArgumentNullException("deviceTypeInfo", StringResources2.GetResourceString3());
      }
      if (fdtVersion == null)
      {
        throw new ArgumentNullException("fdtVersion", StringResources2.GetResourceString4());
      }
      Initialize(dtmProgId, xmlInfo, fdtVersion, dtmType);
    }

    internal Fdt12xTypeInfoProvider()
    {
      _dtmProgId = new SafeStreamValue<string>();
      _typeInfoXml = new SafeStreamValue<string>();
      _supportedFdtVersion = new SafeStreamValue<string>();
      _dtmCategory = new SafeStreamValue<DtmCategory>();
      // The stream items are built here so the group holds the same value objects the properties
      // read.
      _format = new StreamItemGroup("DataVersionNumber", GetStreamItems());
    }

    /// <summary>
    /// a regex using the guid string format
    /// </summary>
    private static readonly Regex GuidRegex = new Regex(GuidStringRegex, RegexOptions.Compiled);

    /// <summary>
    /// FRAMEWORK 4.0: Gets the device classification (Initialization since FDT-1.2).
    /// </summary>
    public DTMClassification Classification
    {
      get
      {
        return _classification;
      }
    }

    /// <summary>
    /// Sets the Classification property.
    /// </summary>
    /// <param name="classification">The classification to set into the property.</param>
    private void SetClassification(DTMClassification classification)
    {
      _classification = classification;
    }

    /// <summary>
    /// Gets the ProgId of the device type's DTM (only used for FDT 1.2 DTMs).
    /// This is needed for PA to be able to register your DTM.
    /// </summary>
    /// <value>The device type's DTM ProgId.</value>
    public string DtmProgId
    {
      get
      {
        return _dtmProgId.GetValue();
      }
    }

    /// <summary>
    /// FRAMEWORK 4.0: Gets the IDVersion of the device type (Initialization since FDT-1.2)
    /// </summary>
    public int IDVersion
    {
      get;
      protected set;
    }

    /// <summary>
    /// Gets the xml string holding the device type information (only FDT 1.2 DTMs).
    /// </summary>
    /// <value>The Xml representation of the device type.</value>
    public string XmlDeviceTypeInfo
    {
      get
      {
        return _typeInfoXml.GetValue();
      }
    }

    /// <summary>
    /// Gets the classification Information (only relevant for Fdt1.2 DTMs).
    /// </summary>
    public override FdtList<DeviceClassification> Classifications
    {
      get; protected set;
    }

    /// <summary>
    /// FRAMEWORK 4.0: Gets the DTM device type variants (Initialization since FDT-1.2).
    /// </summary>
    public override Fdt12XDeviceTypeVariant[] Fdt12XDeviceTypeVariants { get; protected set; }

    /// <summary>
    /// Gets the device Icon.
    /// </summary>
    public string Icon
    {
      get
      {
        if (string.IsNullOrEmpty(_deviceIconName))
        {
          // Computed once from the online-state icon; an empty result is not cached, so it is
          // looked up again on the next read.
          _deviceIconName = GetIconSet()[DTMDeviceState.Online] ?? string.Empty;
        }
        return _deviceIconName;
      }
    }

    /// <summary>
    /// Gets a collection of bitmaps contained within the device definition.
    /// </summary>
    public BitmapCollection DeviceBitmaps
    {
      // Parsed from the XML on first use and cached. UseDeviceTypeVariant resets this cache.
      get { return _bitmaps ?? (_bitmaps = new BitmapCollection(XmlDeviceTypeInfo)); } 
    }
    /// <summary>
    /// Gets the device Icon.
    /// </summary>
    public override System.Drawing.Icon DeviceIcon
    {
      get
      {
        // The icon is loaded once and cached until UseDeviceTypeVariant resets it.
        return _deviceIcon ?? ( _deviceIcon = IconLoader.LoadIcon(Icon));
      }
    }

    /// <summary>
    /// Gets the DTM type.
    /// </summary>
    /// <value>The DTM type, gateway or device.</value>
    public override DtmCategory DTMType
    {
      get
      {
        return _dtmCategory.GetValue();
      }
    }

    /// <summary>
    /// Access the Supported FDT version.
    /// </summary>
    /// <value>The FDT version stored for the device type.</value>
    public override FDTVersion SupportedFDTVersion
    {
      get
      {
        // Parsed on every read. LoadFromBytes normalises old values first, so stored "1.1x" or
        // blank text comes out as 1.1.2.
        return FDTVersion.Parse(_supportedFdtVersion.GetValue());
      }
    }

    internal DtmDeviceIcons GetIconSet()
    {
      // Cached on first use; a later change to the XML by UseDeviceTypeVariant resets the icon
      // set.
      return _icons ?? (_icons = new DtmDeviceIcons(DTMType, XmlDeviceTypeInfo));
    }

    /// <summary>
    /// Determines if the data passed can be deserialized by an instance of Fdt12xTypeInfoProvider.
    /// </summary>
    /// <param name="data">A serialized byte array of data.</param>
    /// <returns>A value indicating whether the data can be deserialized by this instance.</returns>
    public static bool CouldDeserialize(byte[] data)
    {
      return CouldDeserialize(data, new TypeBindingPolicy());
    }

    /// <summary>
    /// Determines if the data passed can be deserialized by an instance of Fdt12xTypeInfoProvider.
    /// </summary>
    /// <param name="data">A serialized byte array of data.</param>
    /// <param name="bindingPolicy">The policy to use for trusting types in the serialized data.</param>
    /// <returns>A value indicating whether the data can be deserialized by this instance.</returns>
    public static bool CouldDeserialize(byte[] data, TypeBindingPolicy bindingPolicy)
    {
      // Only the header signature is checked, so a true result does not promise the rest will
      // load.
      return StreamItemGroup.MatchesSignature(data, "DataVersionNumber", bindingPolicy);
    }

    /// <summary>
    /// Selects the device type variant the provider should use. This method is only valid for Fdt12x device types that actually support the system variant mechanism.
    /// </summary>
    /// <param name="variant">A valid DeviceTypeVariant as provided by the DeviceTypeVariants property.</param>
    public void UseDeviceTypeVariant(Fdt12XDeviceTypeVariant variant)
    {
      if (variant == null)
      {
        throw new ArgumentNullException("variant");
      }

      // create xml file from typeInfo
      string typeInfo = _typeInfoXml.GetValue();
      // The stored XML changes; identification (an ID already set is kept), protocols, help and
      // cached images are recomputed from the new XML.
      Fdt12XDeviceTypeVariant.ApplyVariantXml(variant, ref typeInfo);

      _typeInfoXml.SetValue(typeInfo);
      _icons = null;
      _bitmaps = null;
      _deviceIconName = null;
      _deviceIcon = null;
      UdateProviderPropertiesFromDeviceTypeInfo();
    }

    /// <summary>
    /// Compare to ...
    /// </summary>
    /// <param name="other">that instance</param>
    /// <returns>The lexical order</returns>
    public override int CompareTo(object other)
    {
      if (this == other)
      {
        return 0; // identical
      }
      var item = other as Fdt12xTypeInfoProvider;
      // not the same type
      if (item == null)
      {
        // Any non-provider object sorts before this instance.
        return 1;
      }
      // Icon name is the first sort key, ignoring case; remaining ties fall to the base
      // comparison.
      int i = string.Compare(Icon, item.Icon, StringComparison.OrdinalIgnoreCase);
      if (i != 0)
      {
        return i;
      }
      return base.CompareTo(other);
    }

    /// <summary>
    /// Serializes the object.
    /// </summary>
    /// <exception cref="InvalidOperationException">Always, this data version is read only.</exception>
    public override byte[] Serialize()
    {
      throw new InvalidOperationException("89E4202FC525482CB7873E08A34A33E9");
    }

    /// <summary>
    /// Deserializes the object.
    /// </summary>
    /// <param name="data">Byte-array, filled with a serialized version of the Fdt12xTypeInfoProvider object</param>
    /// <param name="bindingPolicy">The policy to use for trusting types in the serialized data.</param>
    internal void LoadFromBytes(byte[] data, TypeBindingPolicy bindingPolicy)
    {
      _format.DeserializeFromBytes(data, bindingPolicy);
      // Normalises the version after loading so SupportedFDTVersion can parse it. Blank or any
      // "1.1..." value becomes "1.1.2"; "1.2.1" stays as is.
      _supportedFdtVersion.SetValue(TransformSupportedFdtVersion(_supportedFdtVersion.GetValue()));

      // Derived properties are filled only after the raw values have loaded, because they read the
      // XML and category.
      UdateProviderPropertiesFromDeviceTypeInfo();
    }

    /// <summary>
    /// Gets the value items that need to be taken into account for comparison of two object instances.
    /// </summary>
    /// <returns>The list of strings representing the relevant value items of the object instance.</returns>
    protected override List<string> GetComparingValueItems()
    {
      List<string> items = base.GetComparingValueItems();

      items.Add(TrimCompareString(DtmProgId));
      items.Add(Classification.ToString());
      // IDVersion is compared as eight hex digits; 255 gives "000000FF".
      items.Add(IDVersion.ToString("X8", CultureInfo.InvariantCulture));

      return items;
    }

    /// <summary>
    /// Gets the identifier items that need to be taken into account for exclusive identification of the type.
    /// </summary>
    /// <returns>The list of strings representing the items that identify the type.</returns>
    protected override string[] GetIdentifierItems()
    {
      return BuildDeviceTypeIdentifierParts(this);
    }

    /// <summary>
    /// Trys to parse a guid string into an instance of guid.
    /// </summary>
    /// <param name="guidString">the string representation of a guid.</param>
    /// <param name="g">out: a guid value</param>
    /// <returns>returns whether the parsing worked</returns>
    private static bool TryParseGuidString(string guidString, out Guid g)
    {
      bool returnValue = false;
      g = Guid.Empty;

      // The pattern is checked first so the Guid constructor only sees strings it can parse and
      // does not throw.
      if (guidString != null && GuidRegex.IsMatch(guidString))
      {
        g = new Guid(guidString);
        returnValue = true;
      }

      return returnValue;
    }

    /// <summary>
    /// Builds the string representation of device type identifier parts. 
    /// </summary>
    /// <param name="devType">the device type</param>
    /// <returns>the identifier parts</returns>
    private static string[] BuildDeviceTypeIdentifierParts(Fdt12xTypeInfoProvider devType)
    {
      // Only FDT 1.2.1 types with a non-empty ID are keyed by GUID; all others by vendor, name and
      // protocols.
      if (devType.SupportedFDTVersion == FDTVersion.FdtVersion121 && devType.ID != Guid.Empty)
      {
        // only the Guid must be used to identify the device type
        return CreateIdentifierParts_Guid(devType.ID, devType.Version);
      }
      else
      {
        // name and vendor have to match
        return CreateIdentifierParts_Name(devType.Name, devType.Vendor, devType.Version, BuildProtocolsString(devType.RequiredProtocols), BuildProtocolsString(devType.SupportedProtocols));
      }
    }

    /// <summary>
    /// Creates the array of identifier items from a given Guid and version.
    /// </summary>
    /// <param name="id">a guid</param>
    /// <param name="version">a device type version</param>
    /// <returns>an array of strings to be used</returns>
    private static string[] CreateIdentifierParts_Guid(Guid id, string version)
    {
      // there is a promising ID -> do not take too much care about version and OrganizerType
      var temp = new List<string>();
      temp.Add(GuidConverter.GuidToString(id));
      // if we have to use the version - add the item
      if (IsVersionIncluded())
      {
        temp.Add(TrimCompareString(version));
      }
      return temp.ToArray();
    }

    /// <summary>
    /// Creates the array of identifier items from Name, Version, Vendor, required protocols and supported protocols.
    /// </summary>
    /// <param name="name">the name argument</param>
    /// <param name="vendor">the vendor argument</param>
    /// <param name="version">the vrson argument</param>
    /// <param name="requiredTemp">the required protocols</param>
    /// <param name="supportedTemp">the supported protocols</param>
    /// <returns>an array of strings to be used</returns>
    private static string[] CreateIdentifierParts_Name(string name, string vendor, string version, string requiredTemp, string supportedTemp)
    {
      // because we found no guid -> has to be old dtm
      var temp = new List<string>();
      temp.Add(TrimCompareString(vendor));
      temp.Add(TrimCompareString(name));
      // if we have to use the version - add the item
      if (IsVersionIncluded())
      {
        temp.Add(TrimCompareString(version));
      }
      // The protocol strings are added untrimmed, after the optional version, so the part order is
      // fixed for matching.
      temp.Add(requiredTemp);
      temp.Add(supportedTemp);

      return temp.ToArray();
    }

    /// <summary>
    /// Gets the sequence of stream items.
    /// </summary>
    /// <returns>The sequence of stream items to serialize.</returns>
    private IEnumerable<VersionedItem> GetStreamItems()
    {
      return new List<VersionedItem>
      {
        new VersionedItem(_dtmProgId, 1),
        new VersionedItem(_typeInfoXml, 1),
        new VersionedItem(_supportedFdtVersion, 1),
        new VersionedItem(_dtmCategory, 1)
      };
    }

    /// <summary>
    /// Initializes this instance.
    /// </summary>
    /// <param name="dtmProgId">The DTM's PROG ID.</param>
    /// <param name="deviceTypeInfo">device type info as xml.</param>
    /// <param name="fdtVersion">Fdt version of DTM.</param>
    /// <param name="dtmCategory">Category of Dtm.</param>
    private void Initialize(string dtmProgId, string deviceTypeInfo, FDTVersion fdtVersion, DtmCategory dtmCategory)
    {
      // The category is set first because the update steps below branch on DTMType.
      _dtmCategory.SetValue(dtmCategory);
      _dtmProgId.SetValue(dtmProgId);
      _typeInfoXml.SetValue(deviceTypeInfo);
      _supportedFdtVersion.SetValue(fdtVersion.ToString());

      UdateProviderPropertiesFromDeviceTypeInfo();
    }

    /// <summary>String replacement for old supported FDT-version</summary>
    string TransformSupportedFdtVersion(string input)
    {
      // "1.10" also starts with "1.1", so it becomes 1.1.2 as well.
      if (string.IsNullOrWhiteSpace(input) || input.StartsWith("1.1", StringComparison.Ordinal))
      {
        return "1.1.2";
      }
      else
      {
        return input;
      }
    }

    /// <summary>
    /// Updates the provider's properties from the device's type info.
    /// </summary>
    private void UdateProviderPropertiesFromDeviceTypeInfo()
    {
      // Without type XML no derived property is set; all keep their defaults.
      if (string.IsNullOrEmpty(XmlDeviceTypeInfo))
      {
        return;
      }
      UpdateIdentificationProperties();
      UpdatePropertiesFromHandling();
      UpdatePropertiesFromParameterCommunication();
      UpdatePropertiesFromProcessCommunication();
      UpdateDocumentation();
    }

    /// <summary>
    /// Updates the device properties based on the identification properties
    /// </summary>
    private void UpdateIdentificationProperties()
    {
      // Comm DTMs use the field-bus namespace and identification path; all other categories use
      // the topology ones.
      bool isCommDTM = DTMType.CompareTo(DtmCategory.CommDTM) == 0;

      var document = new XmlDocument();
      var nsmngr = new XmlNamespaceManager(document.NameTable);
      // The same prefix is added again two lines down and replaced, so only the category-based
      // namespace stays bound to it.
      nsmngr.AddNamespace(XmlNamespaceKeys.TopologyPrefix, XmlNamespaceKeys.XmlSchemaInstanceNamespace);
      nsmngr.AddNamespace(XmlNamespaceKeys.PxfPrefix, XmlNamespaceKeys.PxfNamespace);
      nsmngr.AddNamespace(XmlNamespaceKeys.TopologyPrefix, isCommDTM ? XmlNamespaceKeys.FieldBusNamespace : XmlNamespaceKeys.TopologyNamespace);

      try
      {
        document.LoadXml(XmlDeviceTypeInfo);
        string dtPath = isCommDTM ? FdtXmlPath.FdtFieldBusDeviceTypeIdentification : FdtXmlPath.FdtDeviceTypeIdentification;
        XmlNode dtNode = document.SelectSingleNode(dtPath, nsmngr);
        XmlAttributeCollection dtAttributes = dtNode.Attributes;

        XmlAttribute xmlAttr = dtAttributes[XmlAttrName.DeviceClass];
        // A DeviceClass value not in DTMClassification makes Enum.Parse throw, and that becomes
        // the ArgumentException below.
        SetClassification(xmlAttr != null ? (DTMClassification)Enum.Parse(typeof(DTMClassification), xmlAttr.Value, true) : DTMClassification.UNKNOWN);

        xmlAttr = dtAttributes[XmlAttrName.DeviceTypeID];
        // An ID already set is kept; the XML GUID only fills an empty ID.
        if (xmlAttr != null && ID == Guid.Empty) // Only used if an invalid (0) ID is returned in the identityObject
        {
          ID = new Guid(xmlAttr.Value);
        }

        xmlAttr = dtAttributes[XmlAttrName.DeviceTypeIDVersion];
        if (xmlAttr != null)
        {
          IDVersion = int.Parse(xmlAttr.Value, CultureInfo.InvariantCulture);
        }

        XmlNode identNodes = dtNode.SelectSingleNode(FdtXmlPath.DeviceTypeIdentification, nsmngr);
        XmlAttributeCollection identAttributes = identNodes.Attributes;
        xmlAttr = identAttributes[XmlAttrName.Name];
        // Name is required: a missing identification node or Name attribute throws and surfaces as
        // ArgumentException.
        Name = xmlAttr.Value;
        xmlAttr = identAttributes[XmlAttrName.Version];
        if (xmlAttr != null)
        {
          Version = xmlAttr.Value;
        }
        xmlAttr = identAttributes[XmlAttrName.Date];
        if (xmlAttr != null)
        {
          Date = xmlAttr.Value;
        }
        xmlAttr = identAttributes[XmlAttrName.Vendor];
        if (xmlAttr != null)
        {
          Vendor = xmlAttr.Value;
        }
      }
      catch (Exception ex)
      {
        // Every parse failure in this block is wrapped in one ArgumentException, with the cause as
        // inner exception.
        throw new ArgumentException(StringResources2.GetResourceString1(), ex);
      }
    }

    /// <summary>
    /// Updates the device properties based on the handling info .
    /// </summary>
    private void UpdatePropertiesFromHandling()
    {
      SupportedProtocols = DescriptionXmlReader.ParseSelectedBusCategories(XmlDeviceTypeInfo);
      // A device type with no selected bus categories falls back to the other categories, so
      // SupportedProtocols is not left empty when those exist.
      if (DTMType == DtmCategory.Device && SupportedProtocols.Length == 0)
      {
        // This is the case of a FDFB
        SupportedProtocols = DescriptionXmlReader.ParseOtherBusCategories(XmlDeviceTypeInfo);
      }
    }

    /// <summary>
    /// Updates the device properties based on the parameter communication info.
    /// </summary>
    private void UpdatePropertiesFromParameterCommunication()
    {
      // Device DTMs get null here, not an empty array; other categories read the other bus
      // categories.
      RequiredProtocols = DTMType.CompareTo(DtmCategory.Device) != 0 ? DescriptionXmlReader.ParseOtherBusCategories(XmlDeviceTypeInfo) : null;
    }

    /// <summary>
    /// Updates the device properties based on the process information.
    /// </summary>
    private void UpdatePropertiesFromProcessCommunication()
    {
      HelpInfos = HelpInfo.GetHelpInfos(XmlDeviceTypeInfo, DTMType);
    }
  }
}
