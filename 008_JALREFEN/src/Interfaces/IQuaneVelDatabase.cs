/*
 * Adds descriptors as persistent objects and removes them again; each add returns a persistent
 * data item. Save-related and update events are declared alongside. IQuaneVelKernel marks its
 * Database property obsolete in favour of Project.
 */
using System;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// used for persistent objects
    /// </summary>
    public interface IQuaneVelDatabase : JALREFEN.Interfaces.IQuaneVelDescriptor
    {
        /// <summary>
        /// Obsolete per IQuaneVelKernel.Database; use IQuaneVelProject instead.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectArgs> AfterSaveEvent;

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> BeforeSaveEvent;

        System.IAsyncResult BeginAddPersistentObject(JALREFEN.Interfaces.IQuaneVelDescriptor descriptor, AsyncCallback callback, object state);

        /// <summary>
        /// This overload also names a parent descriptor; the other one takes none.
        /// </summary>
        System.IAsyncResult BeginAddPersistentObject(JALREFEN.Interfaces.IQuaneVelDescriptor descriptor, JALREFEN.Interfaces.IQuaneVelDescriptor parent, AsyncCallback callback, object state);

        /// <summary>
        /// Serves both add overloads and returns the item, which can then grow child items through
        /// AddItem.
        /// </summary>
        JALREFEN.Interfaces.IQuaneVelPersistentDataItem EndAddPersistentObject(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectArgs> UpdatedEvent;

        System.IAsyncResult BeginRemovePersistentObject(JALREFEN.Interfaces.IQuaneVelDescriptor descriptor, AsyncCallback callback, object state);

        bool EndRemovePersistentObject(System.IAsyncResult asyncResult);
    }
}
