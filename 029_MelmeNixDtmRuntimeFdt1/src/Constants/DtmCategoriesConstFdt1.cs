namespace Fdt.Dtm
{
    /// <summary>Symbolic names of the COM component categories of the FDT 1.2 DTMs (see FdtCategoryManager).</summary>
    internal static class DtmCategoriesConstFdt1
    {
        internal const string CATEGORY_DTM = "CATID_FDT_DTM";
        internal const string CATEGORY_DTM2 = "CATID_FDT_DTM_NET_CLR2.0";
        internal const string CATEGORY_DTM10_DD = "CATID_FDT_CHANNEL";
        internal const string CATEGORY_DTM10_COMM = "CATID_FDT_COMMUNICATION";
        internal const string CATEGORY_DTM11_GATEWAY = "CATID_FDT_BTM";
        internal const string CATEGORY_DTM11_GATEWAY_EMBEDDEVDEV = "CATID_FDT_BTM_NET_CLR2.0";
    }
}
