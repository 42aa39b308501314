using System;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// A window known to the UI kernel: modal, non-modal or progress, as given by WindowTyp. Show,
    /// unload and caption changes are asynchronous. UnloadValidEvent can veto an unload, and
    /// EndUnload then returns false. LoadedEvent, not the end of BeginShow, signals that the window
    /// is actually open.
    /// </summary>
    public interface IQuaneVelWindow : IQuaneVelDescriptor
    {
        /// <summary>
        /// Gets the current caption
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResult
        /// </remarks>
        string Caption { get; }
        /// <summary>
        /// Sets a new caption
        /// </summary>
        IAsyncResult BeginSetCaption(string invokeid, string caption, AsyncCallback callback, object state);
        /// <summary>
        /// Returns true if successful; otherwise false
        /// </summary>
        bool EndSetCaption(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs if caption (via SetCaption) was changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> SetCaptionEvent;
        /// <summary>
        /// to set the progress indicator inside the progress window shown
        /// </summary>
        /// <remarks>
        /// progress = 100 => complete task <br />
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginProgress(float progress, string statetext, AsyncCallback callback, object state);
        /// <summary>
        /// Waits for BeginProgress to finish. It returns nothing, so a failed progress update is
        /// only visible through LastResultEvent. Per the remark above, a progress value of 100
        /// marks the task as complete.
        /// </summary>
        void EndProgress(IAsyncResult asyncResult);
        /// <summary>
        /// Shows the window
        /// </summary>
        /// <remarks>
        /// Result can always be queried with QuaneVelDescriptor.LastResult
        /// </remarks>
        IAsyncResult BeginShow(string invokeid, AsyncCallback callback, object state);
        /// <summary>
        /// Returns true if successful; otherwise false
        /// </summary>
        bool EndShow(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs if windows was show (via Show)
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> ShowEvent;
        /// <summary>
        /// returns the source of the window instance
        /// </summary>
        IQuaneVelDescriptor Source { get; }
        /// <summary>
        /// gets the type of the window
        /// </summary>
        JALREFEN.Enumerations.QuaneVelEnumWindowTyp WindowTyp { get; }
        /// <summary>
        /// returns the QuaneVel user interface type
        /// </summary>
        JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType UiTyp { get; }
        /// <summary>
        /// returns the QuaneVel user interface type information
        /// </summary>
        string UiTypInfo { get; }
        /// <summary>
        /// Unloads the window
        /// </summary>
        /// <remarks>
        /// Result can always be queried with QuaneVelDescriptor.LastResult
        /// </remarks>
        IAsyncResult BeginUnload(string invokeid, AsyncCallback callback, object state);
        /// <summary>
        /// Returns true if successful; otherwise false
        /// </summary>
        bool EndUnload(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after window request unload was submitted (but has not been unloaded yet), programs may
        /// decide whether this event is treated as valid and to according do (Cancel the request). if the event is
        /// canceled (Cancel = true) no window gets unloaded
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs> UnloadValidEvent;
        /// <summary>
        /// Occurs if windows was unloaded (via Unload)
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> UnloadEvent;
        /// <summary>
        /// Occurs after windows was shown (via Show)
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> LoadedEvent;
    }
}
