/*
 * The contract an add-in implements toward the host. It combines the identity from
 * IQuaneVelDescriptor with Begin/End pairs for initialising, getting menus, switching language,
 * starting and terminating an application, and unloading.
 */
using System;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelAddinKernel : JALREFEN.Interfaces.IQuaneVelDescriptor
    {
        System.IAsyncResult BeginGetMenu(JALREFEN.Enumerations.QuaneVelEnumMenuTyp typ, JALREFEN.Interfaces.IQuaneVelProjectNode node, AsyncCallback callback, object state);

        System.Collections.ObjectModel.ReadOnlyCollection<JALREFEN.Classes.QuaneVelMenuItem> EndGetMenu(System.IAsyncResult asyncResult);

        /// <summary>
        /// Hands the add-in the host's UI kernel; no other call on this interface receives one.
        /// </summary>
        System.IAsyncResult BeginInitialise(JALREFEN.Interfaces.IQuaneVelUIKernel kernel, AsyncCallback callback, object state);

        bool EndInitialise(System.IAsyncResult asyncResult);

        int Language { get; }

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventMenuChangedArgs> MenuChangedEvent;

        System.IAsyncResult BeginSetLanguage(int languageid, AsyncCallback callback, object state);

        bool EndSetLanguage(System.IAsyncResult asyncResult);

        System.IAsyncResult BeginStartApplication(JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType typ, string typinfo, AsyncCallback callback, object state);

        /// <summary>
        /// The only End method here that returns a string rather than a bool or a menu collection.
        /// </summary>
        string EndStartApplication(System.IAsyncResult asyncResult);

        /// <summary>
        /// Takes a string refid, the same type that EndStartApplication returns.
        /// </summary>
        System.IAsyncResult BeginTerminateApplication(string refid, AsyncCallback callback, object state);

        bool EndTerminateApplication(System.IAsyncResult asyncResult);

        JALREFEN.Enumerations.QuaneVelEnumAddinTyp AddinTyp { get; }

        System.IAsyncResult BeginUnload(AsyncCallback callback, object state);

        bool EndUnload(System.IAsyncResult asyncResult);
    }
}
