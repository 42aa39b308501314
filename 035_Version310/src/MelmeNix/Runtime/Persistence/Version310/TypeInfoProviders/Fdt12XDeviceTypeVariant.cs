using System;
using System.Collections;
using System.Globalization;
using System.Xml;
using Fdt.Dtm;

namespace MelmeNix.Runtime.Persistence.Version310.TypeInfoProviders
{
  /// <summary>
  /// This instance represents a signals variant information.
  /// </summary>
  [Serializable]
  public class Fdt12XDeviceTypeVariant
  {
    /// <summary>
    /// The variant name.
    /// </summary>
    private string _variant;

    /// <summary>
    /// The variant description.
    /// </summary>
    private string _variantInfo;

    /// <summary>
    /// The order code.
    /// </summary>
    private string _orderCode;

    /// <summary>
    /// Creates an instance of a Fdt12xDeviceTypeVariant.
    /// </summary>
    /// <param name="variant">The variant name.</param>
    /// <param name="variantInfo">The variant description.</param>
    /// <param name="orderCode">The order code.</param>
    protected internal Fdt12XDeviceTypeVariant(string variant, string variantInfo, string orderCode)
    {
      // The setters are private, so a variant's values are fixed once it is built.
      SetVariant(variant);
      SetVariantInfo(variantInfo);
      SetOrderCode(orderCode);
    }

    /// <summary>
    /// Access to DeviceTypeVariants [0..1].
    /// </summary>
    /// <value>This is a label (com.Any35String), which describes the variant signature.</value>
    public string Variant
    {
      get
      {
        return _variant;
      }
    }

    /// <summary>
    /// Sets the variant property.
    /// </summary>
    /// <param name="variant">The variant to set into the property.</param>
    private void SetVariant(string variant)
    {
      _variant = variant;
    }

    /// <summary>
    /// Access to DeviceTypeVariantInfo [0...1].
    /// </summary>
    /// <value> This is a name (com.Any255String), which describes completely the variant.</value>
    public string VariantInfo
    {
      get
      {
        return _variantInfo;
      }
    }

    /// <summary>
    /// Sets the variantInfo property.
    /// </summary>
    /// <param name="variantInfo">The variant info to set into the propery.</param>
    private void SetVariantInfo(string variantInfo)
    {
      _variantInfo = variantInfo;
    }

    /// <summary>
    /// Access to DeviceTypeVariantOrderCode [0...1].
    /// </summary>
    /// <value>It holds the device type variant order code.</value>
    public string OrderCode
    {
      get
      {
        return _orderCode;
      }
    }

    /// <summary>
    /// Sets the orderCode property.
    /// </summary>
    /// <param name="orderCode">The order code to set into the property.</param>
    private void SetOrderCode(string orderCode)
    {
      _orderCode = orderCode;
    }

    /// <summary>
    /// Rewrites typeInfo so the DeviceTypeVariants node is replaced by a clone of the matching
    /// variant node. A null variant or empty XML leaves typeInfo unchanged.
    /// </summary>
    internal static void ApplyVariantXml(Fdt12XDeviceTypeVariant variant, ref string typeInfo)
    {
      if (variant == null)
      {
        return;
      }
      if (string.IsNullOrEmpty(typeInfo))
      {
        return;
      }
      // create xml file from typeInfo
      var xmlTypeInfo = new XmlDocument();
      xmlTypeInfo.LoadXml(typeInfo);

      var nsmngr = new XmlNamespaceManager(xmlTypeInfo.NameTable);
      nsmngr.AddNamespace(XmlNamespaceKeys.PxfPrefix, XmlNamespaceKeys.PxfNamespace);

      // remove the not selected variants of DeviceTpeVariants node
      XmlNode node = xmlTypeInfo.SelectSingleNode(FdtXmlPath.DeviceTypeVariants, nsmngr);
      if (node != null)
      {
        // The variant name goes into the XPath format unescaped; a name that breaks the expression
        // makes the selection throw.
        string xPath = string.Format(CultureInfo.InvariantCulture, FdtXmlPath.DtVariantNodeFromVariant, variant.Variant);
        XmlNode foundNode = node.SelectSingleNode(xPath, nsmngr);
        // When no variant matches, the document is left unchanged but still re-serialized into
        // typeInfo.
        if (foundNode != null)
        {
          node.ParentNode.ReplaceChild(foundNode.Clone(), node);
        }
      }
      // Written back even without changes, so typeInfo comes back as OuterXml rather than the
      // original text.
      typeInfo = xmlTypeInfo.OuterXml;
    }

    /// <summary>
    /// Returns an empty array, never null, when there are no variant nodes.
    /// </summary>
    internal static Fdt12XDeviceTypeVariant[] ParseVariants(string typeInfo, DtmCategory dtmCategory)
    {
      // create xml file from typeInfo
      IList list = new ArrayList();
      XmlDocument xmlTypeInfo = DescriptionXmlReader.CreateDocument(typeInfo, dtmCategory);

      var nsmngr = new XmlNamespaceManager(xmlTypeInfo.NameTable);
      nsmngr.AddNamespace(XmlNamespaceKeys.PxfPrefix, XmlNamespaceKeys.PxfNamespace);

      XmlNodeList xmlNodes = xmlTypeInfo.SelectNodes(FdtXmlPath.DeviceTypeVariant, nsmngr);
      if (xmlNodes != null && xmlNodes.Count > 0)
      {
        foreach (XmlNode node in xmlNodes)
        {
          XmlAttributeCollection xmlAttributes = node.Attributes;
          XmlAttribute xmlAttr = xmlAttributes[XmlAttrName.Variant];
          // The variant attribute is read without a null check, so a variant node lacking it
          // throws; info and order code default to empty.
          string variant = xmlAttr.Value;
          xmlAttr = xmlAttributes[XmlAttrName.Info];
          string variantInfo = (xmlAttr != null) ? xmlAttr.Value : string.Empty;
          xmlAttr = xmlAttributes[XmlAttrName.OrderCode];
          string orderCode = (xmlAttr != null) ? xmlAttr.Value : string.Empty;
          list.Add(new Fdt12XDeviceTypeVariant(variant, variantInfo, orderCode));
        }
      }
      // convert to a variant array
      var variants = new Fdt12XDeviceTypeVariant[list.Count];
      list.CopyTo(variants, 0);
      return variants;
    }
  }
}
