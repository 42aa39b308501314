// Stand-in for the FDT 2 common components: collects the changes of a data subset dictionary until they are
// submitted. An add followed by a remove cancels out; a change of an added subset stays an add.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Fdt.Frame.Storage
{
    public class SubsetDictionaryChangesWatcher : ISubsetChangesWatcher
    {
        private readonly List<KeyValuePair<string, DataSubsetModificationAction>> changes = new List<KeyValuePair<string, DataSubsetModificationAction>>();
        private readonly object monitor = new object();

        public bool IsDatasetLocked { get; private set; }

        public void SubsetDataChanged(string key)
        {
            lock (monitor)
            {
                if (Find(key) == null)
                {
                    changes.Add(new KeyValuePair<string, DataSubsetModificationAction>(key, DataSubsetModificationAction.Changed));
                }
            }
        }

        public bool SubsetAdded(string key)
        {
            lock (monitor)
            {
                var existing = Find(key);
                if (existing == DataSubsetModificationAction.Added || existing == DataSubsetModificationAction.Changed)
                {
                    return false;
                }

                if (existing == DataSubsetModificationAction.Deleted)
                {
                    Remove(key);
                    changes.Add(new KeyValuePair<string, DataSubsetModificationAction>(key, DataSubsetModificationAction.Changed));
                }
                else
                {
                    changes.Add(new KeyValuePair<string, DataSubsetModificationAction>(key, DataSubsetModificationAction.Added));
                }

                return true;
            }
        }

        public void SubsetRemoved(string key)
        {
            lock (monitor)
            {
                var existing = Find(key);
                Remove(key);
                if (existing != DataSubsetModificationAction.Added)
                {
                    changes.Add(new KeyValuePair<string, DataSubsetModificationAction>(key, DataSubsetModificationAction.Deleted));
                }
            }
        }

        public void SetDatasetLocked(bool isLocked)
        {
            IsDatasetLocked = isLocked;
        }

        public FdtList<DataSubsetInfo> GetChangesAndClear(SubsetDictionary dictionary)
        {
            lock (monitor)
            {
                var result = new FdtList<DataSubsetInfo>(changes.Select(c => new DataSubsetInfo(c.Key, c.Value, dictionary)));
                changes.Clear();
                return result;
            }
        }

        private DataSubsetModificationAction? Find(string key)
        {
            foreach (var change in changes)
            {
                if (change.Key == key)
                {
                    return change.Value;
                }
            }

            return null;
        }

        private void Remove(string key)
        {
            changes.RemoveAll(c => c.Key == key);
        }
    }
}
