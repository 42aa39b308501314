// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmSingleInstanceDataAccess.
namespace Ralronex.Fdt100
{
    public interface IDtmSingleInstanceDataAccess
    {
        string GetItemList();
        string Read(string itemSelectionList);
        string Write(string itemList);
    }
}
