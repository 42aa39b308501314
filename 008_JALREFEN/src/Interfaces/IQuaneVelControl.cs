/*
 * An embedded control. BeginInitialise hands it a window, a source object and a user-interface
 * type. Language switching, unloading and a preferred size follow.
 */
using System;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// used by embedded controls
    /// derived from basic class
    /// </summary>
    public interface IQuaneVelControl : JALREFEN.Interfaces.IQuaneVelDescriptor
    {
        /// <summary>
        /// Takes the same typ/typinfo pair as IQuaneVelAddinKernel.BeginStartApplication.
        /// </summary>
        System.IAsyncResult BeginInitialise(JALREFEN.Interfaces.IQuaneVelWindow wnd, JALREFEN.Interfaces.IQuaneVelDescriptor srcobj, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType typ, string typinfo, AsyncCallback callback, object state);

        bool EndInitialise(System.IAsyncResult asyncResult);

        int Language { get; }

        System.IAsyncResult BeginSetLanguage(int languageid, AsyncCallback callback, object state);

        bool EndSetLanguage(System.IAsyncResult asyncResult);

        System.IAsyncResult BeginUnload(AsyncCallback callback, object state);

        bool EndUnload(System.IAsyncResult asyncResult);

        System.Drawing.Size StandardSize { get; }

        /// <summary>
        /// Accompanies StandardSize, which has no setter here.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> StandardSizeChanged;
    }
}
