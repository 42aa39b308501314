// Stand-in for the FDT 2 common components (Fdt.Transformers): the FDT 2 device type of an FDT 1.2 DTM, read from
// its FDT 1.2 device type XML (DtmDeviceType with deviceTypeID, its VersionInformation, and its bus categories:
// ProtDescriptionRef id/name or BusCategory busCategory/busCategoryName, required ones below a Required... element or
// with a CommunicationTypeEntry of a ...required communication type).
using System;
using System.Linq;
using System.Xml.Linq;
using Fdt.Dtm;

namespace Fdt.Transformers
{
    public class DtmTypeTransformer
    {
        public virtual TypeInfo CreateDeviceTypeInfo(string deviceTypeXml)
        {
            XElement root = XElement.Parse(deviceTypeXml);
            XElement type = root.DescendantsAndSelf().FirstOrDefault(e => e.Name.LocalName == "DtmDeviceType") ?? root;
            XElement version = type.Descendants().FirstOrDefault(e => e.Name.LocalName == "VersionInformation");
            var info = new DeviceTypeInfo
            {
                Id = (string)type.Attribute("deviceTypeID") != null ? new Guid((string)type.Attribute("deviceTypeID")) : Guid.Empty,
                ProductName = (string)version?.Attribute("productVariant") ?? (string)version?.Attribute("name"),
                ProductRevision = (string)version?.Attribute("version"),
                Date = (string)version?.Attribute("date"),
                ProductManufacturerName = (string)version?.Attribute("vendor"),
                BusCategories = new FdtList<BusCategory>()
            };
            foreach (XElement protocol in type.Descendants().Where(e => e.Name.LocalName == "ProtDescriptionRef" || e.Name.LocalName == "BusCategory"))
            {
                string id = (string)protocol.Attribute("id") ?? (string)protocol.Attribute("busCategory");
                if (id != null && !info.BusCategories.Any(c => c.ProtocolId == new Guid(id)))
                {
                    bool required = protocol.Ancestors().Any(e => e.Name.LocalName.StartsWith("Required", StringComparison.Ordinal))
                        || protocol.Elements().Any(e => e.Name.LocalName == "CommunicationTypeEntry" && ((string)e.Attribute("communicationType") ?? string.Empty).EndsWith("equired", StringComparison.Ordinal));
                    info.BusCategories.Add(new BusCategory(new Guid(id), (string)protocol.Attribute("name") ?? (string)protocol.Attribute("busCategoryName"),
                        required ? BusCategory.CategoryType.Required : BusCategory.CategoryType.Supported));
                }
            }

            return info;
        }
    }
}
