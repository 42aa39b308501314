// Stand-in for the FDT 2 common components: records which data subsets were added, changed or removed.
namespace Fdt.Frame.Storage
{
    public interface ISubsetChangesWatcher
    {
        void SubsetDataChanged(string key);

        /// <summary>Returns false when the key was already added in this transaction.</summary>
        bool SubsetAdded(string key);

        void SubsetRemoved(string key);

        void SetDatasetLocked(bool isLocked);

        FdtList<DataSubsetInfo> GetChangesAndClear(SubsetDictionary dictionary);
    }
}
