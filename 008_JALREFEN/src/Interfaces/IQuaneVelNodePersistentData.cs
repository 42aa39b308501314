using System;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// each node has own persistent data object for individual settings
    ///  .BeginGetPersistentData / SetPersistentData caches values until .Project.BeginSave called
    /// in opposite the single gettter/settter call write data immediatly. 
    /// </summary>
    public interface IQuaneVelNodePersistentData
    {
        /// <summary>
        /// Data is stored per descriptor, so each caller reads and writes its own string.
        /// </summary>
        System.IAsyncResult BeginGetPersistentData(string invokeid, JALREFEN.Interfaces.IQuaneVelDescriptor Descriptor, AsyncCallback callback, object state);

        string EndGetPersistentData(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionPersistentDataArgs> GetPersistentDataEvent;

        /// <summary>
        /// Cached until the project is saved; nothing is written before that.
        /// </summary>
        System.IAsyncResult BeginSetPersistentData(string invokeid, JALREFEN.Interfaces.IQuaneVelDescriptor Descriptor, string data, AsyncCallback callback, object state);

        bool EndSetPersistentData(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> SetPersistentDataEvent;
    }
}
