// Stand-in for the FDT 2 common components: the persistent data of a DTM instance. Changes are made inside a
// transaction and written when it is closed with commit.
using System;

namespace Fdt.Frame.Storage
{
    public interface IDataset
    {
        event TransactionStartedEventHandler TransactionStarted;

        event TransactionCommittedEventHandler TransactionCommitted;

        event TransactionClosedEventHandler TransactionClosed;

        Guid FormatId { get; set; }

        IDataSubsetDictionary InstanceData { get; }

        IDataSubsetDictionary BulkData { get; }

        LockResult StartTransaction();

        void CommitTransaction();

        void CloseTransaction(bool commitData);
    }
}
