using System;
using System.IO;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Data.Persistence
{
    /// <summary>
    /// A part of engineering data that writes itself to, and reads itself from, a formatter's stream.
    /// </summary>
    internal interface IStreamItem
    {
        event Action Changed;

        event Action Loaded;

        void Serialize(IFormatter formatter, Stream stream);

        void Deserialize(IFormatter formatter, Stream stream);
    }
}
