/*
 * Stored data of one DTM instance, tagged by a format GUID and split into keyed records that can
 * be reached by key or by position.
 */
using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// Persistent data of a DTM instance.
    /// </summary>
    public interface IDTMInstanceData : IDBRecord2
    {
        Guid FormatId { get; set; }
        IDTMInstanceDataRecord this[string key] { get; }
        IDTMInstanceDataRecord this[int index] { get; }
        IDTMInstanceDataRecord AddRecord(string key);
        void RemoveRecord(string key);
        int Count();
    }
}
