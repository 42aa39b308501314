/*
 * Keeps a list of error descriptors. BeginAdd records one from a source descriptor and a text,
 * BeginAcknowledge and BeginClear act on the list, and Collection reads it synchronously.
 */
using System;
using JALREFEN.Classes;
using System.Collections.ObjectModel;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelErrorHandler
    {
        System.IAsyncResult BeginAcknowledge(string invokeid, AsyncCallback callback, object state);

        bool EndAcknowledge(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> AcknowledgeEvent;

        System.IAsyncResult BeginAdd(string invokeid, JALREFEN.Interfaces.IQuaneVelDescriptor src, string desc, AsyncCallback callback, object state);

        /// <summary>
        /// Returns a QuaneVelErrorDescriptor, the same type that Collection holds.
        /// </summary>
        JALREFEN.Classes.QuaneVelErrorDescriptor EndAdd(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionErrorDescriptorArgs> AddEvent;

        ReadOnlyCollection<QuaneVelErrorDescriptor> Collection { get; }

        System.IAsyncResult BeginClear(string invokeid, AsyncCallback callback, object state);

        bool EndClear(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> ClearEvent;
    }
}
