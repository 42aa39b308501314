using System;
using System.IO;

namespace MelmeNix.Runtime.Callbacks
{
    /// <version>
    /// FDT-Version: 6.0 or later.
    /// </version>
    public interface IDtmCatalogRecordStream
    {
        /// <summary>
        /// Opens a read stream.
        /// </summary>
        Stream OpenReadStream();
        /// <summary>
        /// Opens a write stream.
        /// </summary>
        Stream OpenWriteStream();
    }
}
