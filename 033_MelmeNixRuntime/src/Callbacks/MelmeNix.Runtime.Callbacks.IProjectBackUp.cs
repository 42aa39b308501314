using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <version>
    /// FDT-Version: 4.0 or later.
    /// </version>
    public interface IProjectBackUp : IDisposable, IProjectRecord2, IDBRecord2
    {
        /// <summary>
        /// Project backup record.
        /// </summary>
        byte[] BackUp
        {
            // Read-only snapshot of the project as raw bytes.
            get;
        }

    }
}
