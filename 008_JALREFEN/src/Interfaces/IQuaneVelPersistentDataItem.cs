/*
 * A tree of named values. Each item has a Name and a settable Value, and child items are added,
 * fetched and removed by name, with Items listing them.
 */
using System;
using System.Collections.ObjectModel;
using JALREFEN.Enumerations;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// tree object as persistent object
    /// </summary>
    public interface IQuaneVelPersistentDataItem
    {
        IQuaneVelPersistentDataItem AddItem(string name, object initialvalue);

        Boolean Changed { get; }

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> ChangedEvent;

        /// <summary>
        /// Returns the same interface type, so a copy can be handled like the original.
        /// </summary>
        JALREFEN.Interfaces.IQuaneVelPersistentDataItem Clone();

        JALREFEN.Interfaces.IQuaneVelPersistentDataItem GetItem(string name);

        ReadOnlyCollection<JALREFEN.Interfaces.IQuaneVelPersistentDataItem> Items { get;}

        String Name { get;}

        bool RemoveItem(string name);

        object Value { get; set; }
    }
}
