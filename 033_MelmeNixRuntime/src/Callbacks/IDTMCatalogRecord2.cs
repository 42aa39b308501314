/*
 * Stored DTM catalog: its text moves whole through Load and Save, while icons are saved, loaded
 * and cleared as a separate collection.
 */
using System;
using System.Collections.ObjectModel;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// Database record holding the DTM catalog.
    /// </summary>
    public interface IDTMCatalogRecord2 : IDisposable, IDBRecord2
    {
        string Load();
        void Save(string content);
        void SaveIcons(ReadOnlyCollection<DTMCatalogIcon> icons);
        ReadOnlyCollection<DTMCatalogIcon> LoadIcons();
        void ClearAllIcons();
    }
}
