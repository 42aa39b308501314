namespace MelmeNix.Runtime.Persistence.Version310.TypeInfoProviders
{
  /// <summary>
  /// The data set formats of an FDT 1.2 device type, read from its device type information.
  /// </summary>
  public partial class Fdt12xTypeInfoProvider
  {
    /// <summary>A GUID in registry form, with or without braces.</summary>
    private const string GuidStringRegex = @"^\{?[0-9A-Fa-f]{8}-[0-9A-Fa-f]{4}-[0-9A-Fa-f]{4}-[0-9A-Fa-f]{4}-[0-9A-Fa-f]{12}\}?$";

    /// <summary>Reads the data set formats the device type documents.</summary>
    private void UpdateDocumentation()
    {
      _supportedDataFormatInfos = DescriptionXmlReader.ParseDataSetFormats(XmlDeviceTypeInfo);
    }
  }

  /// <summary>Namespaces of the FDT 1.2 device type information.</summary>
  internal static class XmlNamespaceKeys
  {
    public const string TopologyPrefix = "fdt";
    public const string PxfPrefix = "dtminfo";
    public const string XmlSchemaInstanceNamespace = "http://www.w3.org/2001/XMLSchema-instance";
    public const string PxfNamespace = "x-schema:DTMInformationSchema.xml";
    public const string TopologyNamespace = "x-schema:FDTDataTypesSchema.xml";
    public const string FieldBusNamespace = "x-schema:FDTDataTypesSchema.xml";
  }

  /// <summary>Attribute names of the FDT 1.2 device type information.</summary>
  internal static class XmlAttrName
  {
    public const string DeviceClass = "classification";
    public const string DeviceTypeID = "deviceTypeId";
    public const string DeviceTypeIDVersion = "deviceTypeIdVersion";
    public const string Name = "name";
    public const string Version = "version";
    public const string Date = "date";
    public const string Vendor = "vendor";
    public const string Variant = "variant";
    public const string Info = "info";
    public const string OrderCode = "orderCode";
  }

  /// <summary>Paths into the FDT 1.2 device type information.</summary>
  internal static class FdtXmlPath
  {
    public const string FdtDeviceTypeIdentification = "//fdt:DtmDeviceType";
    public const string FdtFieldBusDeviceTypeIdentification = "//fdt:DtmDeviceType";
    public const string DeviceTypeIdentification = "fdt:VersionInformation";
    public const string DeviceTypeVariants = "//dtminfo:DeviceTypeVariants";
    public const string DeviceTypeVariant = "//dtminfo:DeviceTypeVariants/dtminfo:DeviceTypeVariant";
    public const string DtVariantNodeFromVariant = "//dtminfo:DeviceTypeVariants/dtminfo:DeviceTypeVariant[@variant='{0}']";
  }
}
