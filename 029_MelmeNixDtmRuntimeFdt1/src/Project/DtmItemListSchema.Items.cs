using Fdt;
using Fdt.Dtm.DataAccess;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    partial class DtmItemListSchema
    {
        /// <summary>Parses a data element of a data group: the item goes to the group's items.</summary>
        private void ParseData(string xml, FdtList<DataItem> dataGroupItems)
        {
            var groupDataInfo = new DataInfo();
            this.ParseData(xml, groupDataInfo);
            foreach (DataItem item in groupDataInfo.DeviceDataItems)
            {
                dataGroupItems.Add(item);
            }
        }
    }
}
