/*
 * A log of entries that link a source and a destination descriptor. BeginAdd records an entry with
 * a log type and a text, BeginClear acts on the list, and Collection reads it synchronously.
 * LogActive with LogActiveEvent exposes an on/off flag.
 */
using System;
using JALREFEN.Classes;
using JALREFEN.Enumerations;
using System.Collections.ObjectModel;


namespace JALREFEN.Interfaces
{
    /// <summary>
    /// used to log informations about kernel and or addins
    /// </summary>
    public interface IQuaneVelLog
    {
        System.IAsyncResult BeginAdd(string invokeid, JALREFEN.Interfaces.IQuaneVelDescriptor src, JALREFEN.Interfaces.IQuaneVelDescriptor dest, JALREFEN.Enumerations.QuaneVelEnumLogTyp typ, string desc, AsyncCallback callback, object state);

        JALREFEN.Classes.QuaneVelLogDescriptor EndAdd(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionLogDescriptorArgs> AddEvent;

        System.IAsyncResult BeginClear(string invokeid, AsyncCallback callback, object state);

        bool EndClear(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> ClearEvent;

        ReadOnlyCollection<QuaneVelLogDescriptor> Collection { get; }

        /// <summary>
        /// Separate from AddEvent, and carries log descriptor arguments that are not action
        /// arguments.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventLogDescriptorArgs> LogEvent;

        /// <summary>
        /// flag to indicate if log has activate
        /// </summary>
        bool LogActive { get;}

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> LogActiveEvent;
    }
}
