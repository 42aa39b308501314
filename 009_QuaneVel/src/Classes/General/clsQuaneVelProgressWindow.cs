using System;

using JALREFEN.Interfaces;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using PWUtil5;

/**************************************************************************************************
    Namespace       :   QuaneVel.Classes.General

    Class           :   clsQuaneVelProgressWindow

    Description     :   This class implements the Progress Dialog Box.

**************************************************************************************************/
namespace QuaneVel.Classes.General
{
    /**************************************************************************************************
       Class       :   clsQuaneVelProgressWindow

       Description :   For internal use only.

    **************************************************************************************************/
    internal class clsQuaneVelProgressWindow: clsPWBase, IQuaneVelWindow
    {
        #region Variables

        /// <summary>
        /// Used only to raise the window loaded callback, so that callback runs on the GUI thread
        /// while the other events run on the worker thread.
        /// </summary>
        private IQuaneVelGUIThreadInvoker m_GuiThreadInvoker = null;

        /// <summary>
        /// Kept only as given; the actions take their invoke id from the parameter of each call,
        /// not from this field.
        /// </summary>
        private string m_InvokeId = "";
        private IQuaneVelDescriptor m_Source = null;

        private string m_Title = "";

        /// <summary>
        /// Set to null after a successful unload, so a later show no longer calls back into the
        /// client.
        /// </summary>
        private EventHandler<QuaneVelEventWindowArgs> m_WindowloadedCallback = null;
        /// <summary>
        /// Called after every progress update and once more after unload with value 0 and empty
        /// text; also cleared after unload.
        /// </summary>
        private Action<clsQuaneVelProgressWindow> m_ProgressCallback = null;

        /// <summary>
        /// Only ActionProgress sets this, apart from the reset to 0 on unload.
        /// </summary>
        private float m_ProgressValue = 0;
        private string m_ProgressStateText = "";
        #endregion Variables

        /**************************************************************************************************

            Constructor     :   clsQuaneVelProgressWindow

            Description     :   This is the default constructor.

            Parameter       :   guithreadinvoker    - Invoker used to call the window loaded callback on the GUI thread.
                                invokeid            - The invoke Id.
                                source              - Source of Descriptor interface.
                                title               - Window title.
                                windowloadedcallback- Callback function that will be called when the window is shown.
                                progresscallback    - Callback function that will be called when the progress changes.

        **************************************************************************************************/
        public clsQuaneVelProgressWindow(IQuaneVelGUIThreadInvoker guithreadinvoker, string invokeid, IQuaneVelDescriptor source, string title, EventHandler<QuaneVelEventWindowArgs> windowloadedcallback, Action<clsQuaneVelProgressWindow> progresscallback)
        {
            m_InvokeId = invokeid;
            m_Source = source;
            m_Title = title;
            m_WindowloadedCallback = windowloadedcallback;
            m_GuiThreadInvoker = guithreadinvoker;
            m_ProgressCallback = progresscallback;
        }

        #region --- IQuaneVelWindow ---
        /// <summary>
        /// Text that goes with the last progress value; empty until the first update and again
        /// after unload.
        /// </summary>
        public string ProgressStateText
        {
            get { return m_ProgressStateText; }
        }
        /**************************************************************************************************

            Property        :   ProgressValue

            Description     :   This read-only property retrieves the progress value.

        **************************************************************************************************/
        public float ProgressValue
        {
            get { return m_ProgressValue; }
        }

        /**************************************************************************************************

            Property        :   Caption
 
            Description     :   This read-only property returns the window caption value.

        **************************************************************************************************/
        public string Caption
        {
            get { return m_Title; }
        }

        /**************************************************************************************************

            Event           :   SetCaptionEvent
 
            Description     :   This Windows event shall be implemented by the client part. Whenever
                                <see cref="BeginSetCaption"/> and <see cref="EndSetCaption"/> is called, this event
                                will be triggered. For more details, briefly see IQuaneVelWindow.

        **************************************************************************************************/
        public event EventHandler<QuaneVelEventActionBaseArgs> SetCaptionEvent;

        /// <summary>
        /// Runs as the worker action of BeginSetCaption. The inner try turns a handler fault into a
        /// completed result with that exception, so EndSetCaption does not wait forever; the outer
        /// try only guards the casts and tracing.
        /// </summary>
        private void ActionSetCaption(object state)
        {
            try
            {
                PWDebug.TraceIn();

                bool success = false;

                // The state is always the ActionParameterResult1 built by BeginSetCaption, so the
                // cast matches it.
                ActionParameterResult1<string> par = (ActionParameterResult1<string>)state;
                AsyncResult<bool> ar = (AsyncResult<bool>)par.AsyncResult;

                Exception exception = null;
                try
                {
                    // The caption changes before the event fires, so handlers reading Caption
                    // already see the new title.
                    m_Title = par.Result1;

                    success = true;

                    // Copying the delegate into a local keeps a handler removed on another thread
                    // from turning it null between the check and the call.
                    EventHandler<QuaneVelEventActionBaseArgs> myevent = this.SetCaptionEvent;
                    if (myevent != null)
                        myevent(this, new QuaneVelEventActionBaseArgs(par.InvokeId, success, exception));
                }
                catch (Exception x)
                {
                    exception = x;
                }

                // An exception takes precedence over the bool, so EndSetCaption sees the fault
                // instead of a false result.
                if (exception != null)
                {
                    ar.SetAsCompleted(exception, false);
                }
                else
                {
                    ar.SetAsCompleted(success, false);
                }

                PWDebug.TraceOut();
            }
            catch (Exception x)
            {
                PWDebug.ShowException(x);
            }
        }


        /// <summary>
        /// The invoke id goes back to SetCaptionEvent handlers so that they can match the event to
        /// this request.
        /// </summary>
        public IAsyncResult BeginSetCaption(string invokeid, string caption, AsyncCallback callback, object state)
        {
            return AsyncResultFactory.StartAction(new ActionParameterResult1<string>(new AsyncResult<bool>(callback, state), invokeid, caption), ActionSetCaption);
        }

        public bool EndSetCaption(IAsyncResult asyncResult)
        {
            return AsyncResultFactory.EndActionBool(asyncResult);
        }

        /// <summary>
        /// Worker action of BeginProgress; it completes with a null exception on success, and
        /// AsyncResultNoResult carries nothing else.
        /// </summary>
        private void ActionProgress(object state)
        {
            try
            {
                PWDebug.TraceIn();

                ActionParameterResult2<float, string> par = (ActionParameterResult2<float, string>)state;
                AsyncResultNoResult ar = (AsyncResultNoResult)par.AsyncResult;

                Exception exception = null;
                try
                {
                    // Value and text are stored before the callback runs, so the callback reads a
                    // consistent pair through the properties.
                    m_ProgressValue = par.Result1;
                    m_ProgressStateText = par.Result2;

                    if (m_ProgressCallback != null)
                    {
                        m_ProgressCallback(this);
                    }
                }
                catch (Exception x)
                {
                    exception = x;
                }

                // Always completes, even when the callback throws, so EndProgress never blocks.
                ar.SetAsCompleted(exception, false);

                PWDebug.TraceOut();
            }
            catch (Exception x)
            {
                PWDebug.ShowException(x);
            }
        }

        /**************************************************************************************************

            Method          :   BeginProgress

            Description     :   This function shall be implemented by the client part.

        **************************************************************************************************/
        public IAsyncResult BeginProgress(float progress, string statetext, AsyncCallback callback, object state)
        {
            // Progress updates carry no invoke id, so an empty string is passed in its place.
            return AsyncResultFactory.StartAction(new ActionParameterResult2<float, string>(new AsyncResultNoResult(callback, state)
                                                                                           ,""
                                                                                           ,progress
                                                                                           ,statetext), ActionProgress);

        }

        /**************************************************************************************************

            Method          :   EndProgress

            Description     :   This function shall be implemented by the client part.

        **************************************************************************************************/
        public void EndProgress(IAsyncResult asyncResult)
        {
            AsyncResultFactory.EndAction(asyncResult);
        }


        /**************************************************************************************************

            Event           :   ShowEvent

            Description     :   This Windows event shall be implemented by the client part. Whenever 
                                <see cref="BeginShow"/> and <see cref="EndShow"/> is called, this event
                                will be triggered. For more details, briefly see IQuaneVelWindow.

        **************************************************************************************************/
        public event EventHandler<QuaneVelEventActionBaseArgs> ShowEvent;

        /**************************************************************************************************

            Event           :   LoadedEvent

            Description     :   This Windows event shall be implemented by the client part. Whenever 
                                <see cref="BeginShow"/> and <see cref="EndShow"/> is called, this event
                                will be triggered, while the event has loaded the window. For more details,
                                briefly see IQuaneVelWindow.

        **************************************************************************************************/
        public event EventHandler<QuaneVelEventBaseArgs> LoadedEvent;

        /// <summary>
        /// Worker action of BeginShow. The loaded callback goes through the GUI invoker, while
        /// ShowEvent and LoadedEvent are raised on the worker thread.
        /// </summary>
        private void ActionShow(object state)
        {
            try
            {
                PWDebug.TraceIn();

                bool success = false;

                ActionParameter par = (ActionParameter)state;
                AsyncResult<bool> ar = (AsyncResult<bool>)par.AsyncResult;

                Exception exception = null;
                try
                {
                    // Set before the callback runs, so success stays true even if the callback
                    // throws; the exception is what signals the failure.
                    success = true;

                    // Null after unload, so showing an unloaded window skips the client callback
                    // but still raises both events.
                    if (m_WindowloadedCallback != null)
                    {
                        m_GuiThreadInvoker.Invoke(m_WindowloadedCallback, this, new QuaneVelEventWindowArgs(par.InvokeId, this));
                    }
                }
                catch (Exception x)
                {
                    exception = x;
                }

                // One argument object is shared by both events; LoadedEvent receives it through
                // its base type QuaneVelEventBaseArgs.
                QuaneVelEventActionBaseArgs evt = new QuaneVelEventActionBaseArgs(par.InvokeId, success, exception);

                try
                {
                    EventHandler<QuaneVelEventActionBaseArgs> myevent = this.ShowEvent;
                    if (myevent != null)
                        myevent(this, evt);

                    EventHandler<QuaneVelEventBaseArgs> myevent2 = this.LoadedEvent;
                    if (myevent2 != null)
                        myevent2(this, evt);
                }
                catch (Exception x)
                {
                    PWDebug.ShowException(x);
                }

                // The events fire before completion, so EndShow only returns after the handlers
                // have run.
                if (exception != null)
                {
                    ar.SetAsCompleted(exception, false);
                }
                else
                {
                    ar.SetAsCompleted(success, false);
                }

                PWDebug.TraceOut();
            }
            catch (Exception x)
            {
                PWDebug.ShowException(x);
            }
        }

        /**************************************************************************************************

            Method          :   BeginShow

            Description     :   Request to show the window and call (see <see cref="clsQuaneVelFrame.BeginCreateProgressWindow"/>
                                WindowLoadedCallback of the client plugin.

        **************************************************************************************************/
        public IAsyncResult BeginShow(string invokeid, AsyncCallback callback, object state)
        {
            // The bool result is true unless the loaded callback failed.
            return AsyncResultFactory.StartAction(new ActionParameter(new AsyncResult<bool>(callback, state), invokeid), ActionShow);
        }

        /**************************************************************************************************

            Method          :   EndShow

            Description     :   This function needs to be called after <see cref="BeginShow"/> anytime.  
                                The function call shall occur on the GUI thread.

        **************************************************************************************************/
        public bool EndShow(IAsyncResult asyncResult)
        {
            return AsyncResultFactory.EndActionBool(asyncResult);
        }

        /**************************************************************************************************
 
            Property        :    Source
 
            Description     :    Gets and returns the Source instance of <see cref="IQuaneVelDescriptor"/>.
 
        **************************************************************************************************/
        public IQuaneVelDescriptor Source
        {
            get { return m_Source; }
        }

        /**************************************************************************************************
 
            Property        :   WindowTyp
 
            Description     :   Readonly property, which contains the type of the window QuaneVel has;
                                <see cref="QuaneVelEnumWindowTyp"/>
 
        **************************************************************************************************/
        public QuaneVelEnumWindowTyp WindowTyp
        {
            // Fixed value, because this class only ever stands for the progress window.
            get { return QuaneVelEnumWindowTyp.QuaneVelWindowTypProgress; }
        }
        /**************************************************************************************************
 
            Property        :   UiTyp
 
            Description     :   Readonly property, which contains the type of the user interface QuaneVel has.
                                The concrete type for the UI is <see cref="UiTypInfo"/>
 
        **************************************************************************************************/
        public QuaneVelEnumUserinterfaceType UiTyp
        {
            // A progress window has no user interface type of its own, so UiTypInfo is empty as
            // well.
            get { return QuaneVelEnumUserinterfaceType.QuaneVelEnumUserinterfaceTypNone; }
        }
        /**************************************************************************************************
 
            Property        :   UiTypInfo
 
            Description     :   Readonly property, which contains the concrete type of the user interface QuaneVel has.
 
                                E.g. ctrlMeasurementView is the type of the
                                DataView user interface.
 
        **************************************************************************************************/
        public string UiTypInfo
        {
            get { return ""; }
        }



        /**************************************************************************************************

            Event           :   UnloadValidEvent

            Description     :   Triggered before unloading; a handler may cancel the unload.

        **************************************************************************************************/
        public event EventHandler<QuaneVelEventCancelBaseArgs> UnloadValidEvent;


        /**************************************************************************************************

            Event           :   UnloadEvent

            Description     :   Triggered after an unload request has been processed.

        **************************************************************************************************/
        public event EventHandler<QuaneVelEventActionBaseArgs> UnloadEvent;

        /// <summary>
        /// Worker action of BeginUnload. Any UnloadValidEvent handler can veto by setting Cancel;
        /// with no handlers the unload always goes ahead.
        /// </summary>
        private void ActionUnload(object state)
        {
            try
            {
                PWDebug.TraceIn();

                bool success = false;

                ActionParameter par = (ActionParameter)state;
                AsyncResult<bool> ar = (AsyncResult<bool>)par.AsyncResult;

                Exception exception = null;
                try
                {
                    success = true;

                    EventHandler<QuaneVelEventCancelBaseArgs> myevent3 = UnloadValidEvent;
                    if (myevent3 != null)
                    {
                        QuaneVelEventCancelBaseArgs canceleventargs = new QuaneVelEventCancelBaseArgs(par.InvokeId);
                        myevent3(this, canceleventargs);

                        // With several handlers only the final Cancel value counts, because all of
                        // them share one argument object.
                        success = !canceleventargs.Cancel;
                    }

                    if (success)
                    {
                        // The reset is pushed through the callback once before it is released, so
                        // the client UI shows zero progress.
                        m_ProgressValue = 0;
                        m_ProgressStateText = "";
                        if (m_ProgressCallback != null)
                        {
                            m_ProgressCallback(this);
                        }

                        // The callbacks are released only on a successful unload; a cancelled
                        // unload keeps the window fully working.
                        m_ProgressCallback = null;
                        m_WindowloadedCallback = null;
                    }
                }
                catch (Exception x)
                {
                    exception = x;
                }


                // UnloadEvent fires even after a cancel or a fault, and success and exception
                // report the outcome.
                try
                {
                    EventHandler<QuaneVelEventActionBaseArgs> myevent = this.UnloadEvent;
                    if (myevent != null)
                        myevent(this, new QuaneVelEventActionBaseArgs(par.InvokeId, success, exception));
                }
                catch (Exception x)
                {
                    PWDebug.ShowException(x);
                }

                if (exception != null)
                {
                    ar.SetAsCompleted(exception, false);
                }
                else
                {
                    ar.SetAsCompleted(success, false);
                }

                PWDebug.TraceOut();
            }
            catch (Exception x)
            {
                PWDebug.ShowException(x);
            }
        }

        /**************************************************************************************************

            Method          :   BeginUnload

            Description     :   Request to unload the window; resets the progress and releases the callbacks.

        **************************************************************************************************/
        public IAsyncResult BeginUnload(string invokeid, AsyncCallback callback, object state)
        {
            return AsyncResultFactory.StartAction(new ActionParameter(new AsyncResult<bool>(callback, state), invokeid), (ActionUnload));
        }

        /**************************************************************************************************

            Method          :   EndUnload

            Description     :   This function needs to be called after <see cref="BeginUnload"/>.

        **************************************************************************************************/
        public bool EndUnload(IAsyncResult asyncResult)
        {
            return AsyncResultFactory.EndActionBool(asyncResult);
        }


        #endregion --- IQuaneVelWindow ---
    }
}
