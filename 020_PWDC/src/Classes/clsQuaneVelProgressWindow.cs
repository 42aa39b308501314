/*
 * Adapts the state machine's progress display to the QuaneVel window interface, which uses
 * Begin/End asynchronous pairs. Each Begin method packs its arguments and a new async result into
 * a parameter object, then hands that object and a private Action method to
 * AsyncResultFactory.StartAction. Each Action method casts the state back, does its work, and
 * raises the matching events. It then completes the async result with the exception it caught or
 * with a success value, which the End method returns. Setting the caption stores the title.
 * Progress writes the state text and the progress value. Show runs the loaded callback on the GUI
 * thread. Unload lets subscribers cancel.
 */
using System;
using OR = PWUtil5;
using PWUTIL = PWUtil5;

namespace PWDC.Classes
{
    internal class clsQuaneVelProgressWindow : PWUtil5.clsPWBase, JALREFEN.Interfaces.IQuaneVelWindow, JALREFEN.Interfaces.IQuaneVelDescriptor
    {
        #region + Variables ...
        /// <summary>
        /// Used only by ActionShow to run the window-loaded callback.
        /// </summary>
        JALREFEN.Interfaces.IQuaneVelGUIThreadInvoker m_GuiThreadInvoker = null;
        String m_InvokeId = "";
        JALREFEN.Interfaces.IQuaneVelDescriptor m_Source = null;
        String m_Title = "";
        clsStateMachine m_StateMachine = null;
        PWDC.Interfaces.IDCUiWrapper m_UIWrapper = null;
        /// <summary>
        /// May be null, in which case ActionShow skips the GUI-thread call.
        /// </summary>
        EventHandler<JALREFEN.EventArgs.QuaneVelEventWindowArgs> m_WindowloadedCallback = null;
        #endregion
        #region + Methods ...

        #region .  Public  .

        public clsQuaneVelProgressWindow(PWDC.Interfaces.IDCUiWrapper uiwrapper, clsStateMachine statemachine, JALREFEN.Interfaces.IQuaneVelGUIThreadInvoker guithreadinvoker, String invokeid, JALREFEN.Interfaces.IQuaneVelDescriptor source, String title, EventHandler<JALREFEN.EventArgs.QuaneVelEventWindowArgs> windowloadedcallback)
        {
            this.m_UIWrapper = uiwrapper;
            this.m_StateMachine = statemachine;
            this.m_InvokeId = invokeid;
            this.m_Source = source;
            this.m_Title = title;
            this.m_WindowloadedCallback = windowloadedcallback;
            this.m_GuiThreadInvoker = guithreadinvoker;
        }

        #region IQuaneVelWindow Members

        public String Caption
        {
            get
            {
                return this.m_Title;
            }
        }

        /// <summary>
        /// Raised after the title is stored. It carries the caller's invoke id and whether storing
        /// succeeded.
        /// </summary>
        public event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> SetCaptionEvent;
        private void ActionSetCaption(object state)
        {
            try
            {
                PWUTIL.PWDebug.TraceIn();

                Boolean successflag = false;
                // The casts depend on BeginSetCaption having packed a
                // ActionParameterResult1<string> with an AsyncResult<bool>.
                PWUTIL.ActionParameterResult1<string> pactionparameterresult1 = (PWUTIL.ActionParameterResult1<string>)state;
                OR.AsyncResult<System.Boolean> parasyncresult = (OR.AsyncResult<System.Boolean>)pactionparameterresult1.AsyncResult;

                Exception handledException = null;
                try
                {
                    this.m_Title = pactionparameterresult1.Result1;
                    successflag = true;
                }
                catch (Exception ex)
                {
                    handledException = ex;
                }

                // Exceptions from subscribers are only shown. They do not change the result
                // reported to the caller.
                try
                {
                    EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> handler = this.SetCaptionEvent;
                    if (handler != null)
                        handler(this, new JALREFEN.EventArgs.QuaneVelEventActionBaseArgs(pactionparameterresult1.InvokeId, successflag, handledException));
                }
                catch (Exception ex)
                {
                    PWUTIL.PWDebug.ShowException(ex);
                }

                // A caught exception takes precedence, so EndSetCaption sees the failure rather
                // than the false flag.
                if (handledException != null)
                    parasyncresult.SetAsCompleted(handledException, false);
                else
                    parasyncresult.SetAsCompleted(successflag, false);

                PWUTIL.PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWUTIL.PWDebug.ShowException(ex);
            }
        }
        public IAsyncResult BeginSetCaption(String invokeid, String caption, AsyncCallback callback, Object state)
        {
            // Result1 of the parameter object carries the new caption read by ActionSetCaption.
            return PWUTIL.AsyncResultFactory.StartAction(new PWUTIL.ActionParameterResult1<string>(new OR.AsyncResult<System.Boolean>(callback, state), invokeid, caption), ActionSetCaption);
        }
        public Boolean EndSetCaption(IAsyncResult asyncResult)
        {
            return PWUTIL.AsyncResultFactory.EndActionBool(asyncResult);
        }


        private void ActionProgress(Object state)
        {
            try
            {
                PWUTIL.PWDebug.TraceIn();
                // Result1 is the progress value and Result2 is the state text, matching the order
                // in BeginProgress.
                PWUTIL.ActionParameterResult2<float, string> pactionparameterresult2 = (PWUTIL.ActionParameterResult2<float, string>)state;
                PWUTIL.AsyncResultNoResult psat = (PWUTIL.AsyncResultNoResult)pactionparameterresult2.AsyncResult;

                Exception handledException = null;
                try
                {
                    PWDC.Interfaces.IDCState dCstate = this.m_StateMachine.CurrentState as PWDC.Interfaces.IDCState;
                    // When the current state does not implement IDCState, nothing is updated, yet
                    // the call still completes without an error.
                    if (dCstate != null)
                    {
                        // The state text is set before the progress value, so both reflect the
                        // same step.
                        dCstate.StateText = pactionparameterresult2.Result2;
                        this.m_UIWrapper.SetProgress(pactionparameterresult2.Result1);
                    }
                }
                catch (Exception ex)
                {
                    handledException = ex;
                }

                // Passes null when nothing failed, so this no-result async completes either way.
                psat.SetAsCompleted(handledException, false);

                PWUTIL.PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWUTIL.PWDebug.ShowException(ex);
            }
        }
        public IAsyncResult BeginProgress(Single progress, String statetext, AsyncCallback callback, Object state)
        {
            // The progress call has no invoke id, so an empty one is packed.
            return PWUTIL.AsyncResultFactory.StartAction(new PWUTIL.ActionParameterResult2<float, string>(new OR.AsyncResultNoResult(callback, state), "", progress, statetext), ActionProgress);
        }
        public void EndProgress(IAsyncResult asyncResult)
        {
            PWUTIL.AsyncResultFactory.EndAction(asyncResult);
        }

        public event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> ShowEvent;

        public event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> LoadedEvent;
        private void ActionShow(Object state)
        {
            try
            {
                PWUTIL.PWDebug.TraceIn();
                Boolean successflag = false;
                PWUTIL.ActionParameter pactionparameter = (PWUTIL.ActionParameter)state;

                OR.AsyncResult<System.Boolean> parasyncresult = (OR.AsyncResult<System.Boolean>)pactionparameter.AsyncResult;
                Exception handledException = null;
                try
                {
                    // Set before the callback runs. If the callback throws, the flag stays true
                    // but the exception is what gets completed.
                    successflag = true;

                    if (m_WindowloadedCallback != null)
                    {
                        // The callback runs through the GUI thread invoker and receives this
                        // window as the window argument.
                        this.m_GuiThreadInvoker.Invoke(m_WindowloadedCallback, this, new JALREFEN.EventArgs.QuaneVelEventWindowArgs(pactionparameter.InvokeId, this));
                    }
                }
                catch (Exception ex)
                {
                    handledException = ex;
                }

                // One args object is shared by both events. LoadedEvent takes the base args type,
                // so the derived instance fits.
                JALREFEN.EventArgs.QuaneVelEventActionBaseArgs paeventactionbaseargs = new JALREFEN.EventArgs.QuaneVelEventActionBaseArgs(pactionparameter.InvokeId, successflag, handledException);

                try
                {
                    // ShowEvent is raised before LoadedEvent. An exception in the first handler
                    // skips the second.
                    EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> handlerShown = this.ShowEvent;
                    if (handlerShown != null)
                        handlerShown(this, paeventactionbaseargs);

                    EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> handlerLoaded = this.LoadedEvent;
                    if (handlerLoaded != null)
                        handlerLoaded(this, paeventactionbaseargs);
                }
                catch (Exception ex)
                {
                    PWUTIL.PWDebug.ShowException(ex);
                }


                if (handledException != null)
                    parasyncresult.SetAsCompleted(handledException, false);
                else
                    parasyncresult.SetAsCompleted(successflag, false);

                PWUTIL.PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWUTIL.PWDebug.ShowException(ex);
            }
        }
        public IAsyncResult BeginShow(String invokeid, AsyncCallback callback, Object state)
        {
            return PWUTIL.AsyncResultFactory.StartAction(new PWUTIL.ActionParameter(new OR.AsyncResult<System.Boolean>(callback, state), invokeid), ActionShow);
        }
        public Boolean EndShow(IAsyncResult asyncResult)
        {
            return PWUTIL.AsyncResultFactory.EndActionBool(asyncResult);
        }

        public JALREFEN.Interfaces.IQuaneVelDescriptor Source
        {
            get
            {
                return this.m_Source;
            }
        }

        public JALREFEN.Enumerations.QuaneVelEnumWindowTyp WindowTyp
        {
            get
            {
                // Fixed values: the window is never listed, is reported as a Windows Forms
                // interface, and has no extra interface info.
                return JALREFEN.Enumerations.QuaneVelEnumWindowTyp.NotShownInList;
            }
        }

        public JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType UiTyp
        {
            get
            {
                return JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.WindowsForm;
            }
        }

        public String UiTypInfo
        {
            get
            {
                return "";
            }
        }
        public event EventHandler<JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs> UnloadValidEvent;

        public event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> UnloadEvent;
        private void ActionUnload(Object state)
        {
            try
            {
                PWUTIL.PWDebug.TraceIn();

                Boolean successflag = false;
                PWUTIL.ActionParameter pactionparameter = (PWUTIL.ActionParameter)state;

                OR.AsyncResult<System.Boolean> parasyncresult = (OR.AsyncResult<System.Boolean>)pactionparameter.AsyncResult;

                Exception handledException = null;
                try
                {
                    successflag = true;
                    // With no UnloadValidEvent subscriber, unloading succeeds. A subscriber that
                    // sets Cancel makes the result false.
                    EventHandler<JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs> handlerUnloadValid = this.UnloadValidEvent;
                    if (handlerUnloadValid != null)
                    {
                        JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs pcanceleventargs = new JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs(pactionparameter.InvokeId);
                        handlerUnloadValid(this, pcanceleventargs);
                        successflag = !pcanceleventargs.Cancel;
                    }
                }
                catch (Exception ex)
                {
                    handledException = ex;
                }


                try
                {
                    EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> handlerUnload = this.UnloadEvent;
                    // UnloadEvent is raised even when unloading was cancelled or failed, and
                    // carries the flag and the exception.
                    if (handlerUnload != null)
                        handlerUnload(this, new JALREFEN.EventArgs.QuaneVelEventActionBaseArgs(pactionparameter.InvokeId, successflag, handledException));
                }
                catch (Exception ex)
                {
                    PWUTIL.PWDebug.ShowException(ex);
                }

                // A caught exception outranks the flag. Otherwise EndUnload returns false exactly
                // when a subscriber cancelled.
                if (handledException != null)
                    parasyncresult.SetAsCompleted(handledException, false);
                else
                    parasyncresult.SetAsCompleted(successflag, false);

                PWUTIL.PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWUTIL.PWDebug.ShowException(ex);
            }
        }
        public IAsyncResult BeginUnload(String invokeid, AsyncCallback callback, Object state)
        {
            // The invoke id passed here is handed to the cancel args and to UnloadEvent.
            return PWUTIL.AsyncResultFactory.StartAction(new PWUTIL.ActionParameter(new OR.AsyncResult<System.Boolean>(callback, state), invokeid), ActionUnload);
        }
        public Boolean EndUnload(IAsyncResult asyncResult)
        {
            return PWUTIL.AsyncResultFactory.EndActionBool(asyncResult);
        }
        #endregion

        #endregion

        #endregion
    }

}
