// Stand-in for the FDT 2 common components: the persistent data of a DTM instance. Changes are made inside a
// transaction and written when it is closed with commit.
using System;

namespace Fdt.Frame.Storage
{
    public interface IDataset
    {
        Guid FormatId { get; set; }

        IDataSubsetDictionary InstanceData { get; }

        bool HasActiveTransaction { get; }

        void StartTransaction();

        void CloseTransaction(bool commit);
    }
}
