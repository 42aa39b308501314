/*
 * Reads icon file paths for a DTM from catalog XML and maps them to device states. The constructor
 * empties all three paths and parses the catalog once. The category picks the namespace and XPath,
 * and each matched node's Name is turned into a local path and stored in the slot named by its
 * Type attribute. GetIcon loads the path the indexer selects.
 */
using System;
using System.IO;
using System.Xml;
using Fdt.Dtm;
using MelmeNix.Runtime;

internal sealed class DtmDeviceIcons
{
  #region Fields, Properties, Indexers

  private string largeIconFileName ;
  private string smallIconFileName ;
  private string overlayIconFileName = String.Empty;

  /// <summary>
  /// Liefert mit <paramref name="state"/> den Dateipfad zu dem generischen FDT 2.1.0 Icon des DTMDeviceTypes.
  /// </summary>
  /// <returns>Liefert <c>String.Empty</c>, wenn das Icon noch nicht initialisiert wurde.</returns>
  public string this[DTMDeviceState state]
  {
    get
    {
      // Normal yields the large path, Alarm the small one and Warning the overlay one; any other
      // state yields String.Empty, as does a slot no catalog node filled.
      switch (state)
      {
        case DTMDeviceState.Normal:
          return this.largeIconFileName;

        case DTMDeviceState.Alarm:
          return this.smallIconFileName;

        case DTMDeviceState.Warning:
          return this.overlayIconFileName;

        default:
          return String.Empty;
      }
    }
  }
  #endregion

  #region ctor

  public DtmDeviceIcons(DtmCategory deviceCategory, string xmlCatalog21)
  {
    this.largeIconFileName = String.Empty;
    this.smallIconFileName = String.Empty;
    this.overlayIconFileName = String.Empty;

    this.Initialize(deviceCategory, xmlCatalog21);
  }
  #endregion

  public System.Drawing.Icon GetIcon(DTMDeviceState state)
  {
    return IconLoader.LoadIcon(this[state]);
  }

  private void Initialize(DtmCategory deviceCategory, string xmlCatalog21)
  {
    const string schemaInformation = @"http://www.hartcomm.org/schema/information/foundation/DTM1131";
    const string schemaTechnology = @"http://www.hartcomm.org/schema/technology/device-integration/DTM1131";
    
    var isDeviceTypeDtm = deviceCategory == DtmCategory.DeviceTypeDtm;

    var xmlDocument = new XmlDocument();
    // Setting XmlResolver to null keeps LoadXml from fetching external DTDs or entities referenced
    // by the catalog.
    xmlDocument.XmlResolver = null;
    var namespaceResolver = new XmlNamespaceManager(xmlDocument.NameTable);
    var schemaUrl = isDeviceTypeDtm ? schemaTechnology : schemaInformation;

    namespaceResolver.AddNamespace("x", schemaUrl);

    xmlDocument.LoadXml(xmlCatalog21);

    // DeviceTypeDtm catalogs are searched for DATATYPE profile tags in the technology namespace,
    // other categories for File elements in the information namespace.
    var xPath = isDeviceTypeDtm ? "//x:ProfileTag[@SchemaCategory='DATATYPE']" : "//x:File";
    var iconNodes = xmlDocument.SelectNodes(xPath, namespaceResolver);

    if (iconNodes == null || iconNodes.Count == 0)
      return;

    foreach (var nodeInformation in iconNodes)
    {
      var node = (XmlNode)nodeInformation;
      var attributes = node.Attributes;

      var nodeAttribute = attributes["Type"];
      // For DeviceTypeDtm nodes the Name attribute is looked up in the information namespace,
      // otherwise without a namespace.
      var fileName = isDeviceTypeDtm ? attributes["Name", schemaInformation].Value : attributes["Name"].Value;

      // Auf die Bilddateien kann nur lokal (also nicht via Http) zugegriffen werden,
      // weshalb ich 'localPath' ermittle.
      fileName = GetRelativePath(fileName);

      if (nodeAttribute == null)
      {
        // Fall: Unspezifiziertes Bild, weshalb ich es 1:1 an Normal übertrage.
        this.largeIconFileName = fileName;
        continue;
      }

      // Nodes are processed in document order, so a later node with the same Type overwrites an
      // earlier path; an untyped node and a Large node share the large slot, and unknown Type
      // values are ignored.
      var type = nodeAttribute.Value;
      switch (type)
      {
        case "Small": this.smallIconFileName = fileName; break;
        case "Large": this.largeIconFileName = fileName; break;
        case "Overlay": this.overlayIconFileName = fileName; break;
      }
    }
  }

  private string GetRelativePath(string fileName)
  {
    if (String.IsNullOrEmpty(fileName))
    {
      return fileName;
    }

    try
    {
      var uri = new Uri(fileName);

      return uri.LocalPath;
    }
    catch (UriFormatException)
    {
      return fileName;
    }
  }
}
