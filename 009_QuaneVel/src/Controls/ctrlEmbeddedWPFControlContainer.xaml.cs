/*
 * Hosts a user interface control inside a WPF container. A Windows Forms control goes into a forms
 * host and a WPF user control into a content host, while a wait panel shows until loading ends.
 * The control is passed in, created as a print control, requested asynchronously from a project
 * node (finished in GetWindowControl_Callback), or loaded by prog id; LoadPWControl then
 * initialises and hosts it. Show, caption and unload are Begin/End pairs run through
 * AsyncResultFactory, with show always and verbose unload on the GUI thread invoker. m_Result,
 * guarded by m_LockObject, lets only one unload run at a time, and a successful unload releases
 * the control and removes the window from the application's window list.
 */
namespace QuaneVel.Controls
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.CompilerServices;
    using System.ComponentModel;
    using System.Windows.Markup;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media.Animation;

    using PWUtil.Language.Classes;
    using PWUtil.Language.Interface;
    using PWUtil.WPF.Controls;
    using PWUtil5;
    using JALREFEN;
    using JALREFEN.Enumerations;
    using JALREFEN.Interfaces;
    using JALREFEN.EventArgs;

    using JALREFEN.Intern;
    using JALREFEN.Intern.Interfaces;
    // <summary>
    // Interaction logic for ctrlEmbeddedWPFControlContainer.xaml
    // </summary>
    public partial class ctrlEmbeddedWPFControlContainer : ctrlBaseWpf, JALREFEN.Interfaces.IQuaneVelWindow1, System.ComponentModel.INotifyPropertyChanged
    {
        /// <summary>
        /// Guards m_Result and m_CancelUnload, which are read and written by BeginUnload and
        /// CancelUnload callers as well as by ActionUnload.
        /// </summary>
        private object m_LockObject = new object();
        /// <summary>
        /// Set by CancelUnload and polled by the wait loop in ActionUnload; reset to false each
        /// time a new unload starts.
        /// </summary>
        private bool m_CancelUnload;
        private string m_Id;
        private string m_Caption = "";
        /// <summary>
        /// True while the control is still being obtained; ActionShow treats a missing control as a
        /// cancelled load only once this is false.
        /// </summary>
        private bool m_LoadActive = true;
        private EventHandler<QuaneVelEventBaseArgs> m_LoadedEvent;
        private EventHandler<QuaneVelEventActionBaseArgs> m_ShowEvent;
        private EventHandler<QuaneVelEventCancelBaseArgs> m_UnloadValidEvent;
        private EventHandler<QuaneVelEventActionBaseArgs> m_UnloadEvent;
        private IQuaneVelControl m_PWCtrl;
        /// <summary>
        /// The async result of the unload in progress, or null when none runs; BeginUnload uses it
        /// to allow one unload at a time, and CancelUnload accepts only this exact object.
        /// </summary>
        private IAsyncResult m_Result;
        private IQuaneVelDescriptor m_Source;
        private QuaneVelEnumUserinterfaceType m_UiTyp;
        private string m_UiTypInfo;
        private clsQuaneVelApplication m_PWApp;
        /// <summary>
        /// Set only for project sources and combined with the application's docked view setting in
        /// HeaderVisible.
        /// </summary>
        private bool m_HeaderVisible;
        /// <summary>
        /// Kept in a field so that ReleasePWCtrl can unsubscribe the same delegate instance it
        /// subscribed.
        /// </summary>
        EventHandler m_PWAPPDockedWindowViewChangedCallback;
        /// <summary>
        /// pwctrl may be null, in which case LoadControlObject finds or creates the control; on the
        /// project-node path that finishes later, so the constructor can return with the wait panel
        /// still shown.
        /// </summary>
        public ctrlEmbeddedWPFControlContainer(IQuaneVelDescriptor source, QuaneVelEnumUserinterfaceType uityp, string uitypinfo, IQuaneVelControl pwctrl)
            : base()
        {
            try
            {
                InitializeComponent();
                m_PWAPPDockedWindowViewChangedCallback = new EventHandler(PWApp_DockedWindowViewChanged);
                this.AddTranslateControl(lblCreationActive);
                m_Source = source;
                m_UiTyp = uityp;
                m_UiTypInfo = uitypinfo;
                // Only project sources get a node item bound into the window header; other sources
                // leave the header hidden.
                if (m_Source.ObjectTyp == QuaneVelEnumObjectTyp.Project)
                {
                    ctrlWindowHeader.ViewModel.NodeItem = new QuaneVel.Classes.Data.clsVMNodeItem(null, m_Source as IQuaneVelProjectNode, 0, null);
                    m_HeaderVisible = true;
                }
                // Relies on the running application being TorneRo.App; the cast throws for any
                // other application type.
                m_PWApp = ((TorneRo.App)System.Windows.Application.Current).PWApp;
                m_PWApp.DockedWindowViewChanged += m_PWAPPDockedWindowViewChangedCallback;
                // Binding to itself lets the XAML bind HeaderVisible and IsFormsUI.
                this.DataContext = this;
                LoadControlObject(pwctrl);
                // Runs after LoadControlObject, so a control that is still loading asynchronously
                // at this point is skipped by the language forwarding in SetLanguage.
                SetLanguage(((TorneRo.App)System.Windows.Application.Current).MainLanguage);
            }
            catch (System.Exception e)
            {
                // Marks loading as over so that a later Show reports a user cancel instead of
                // treating the missing control as still loading.
                m_LoadActive = false;
                throw e;
            }
        }
        public bool HeaderVisible
        {
            get
            {
                // Both conditions are needed: a project source and the application's docked window
                // view; PWApp_DockedWindowViewChanged raises the change notification when the
                // second one flips.
                return (m_HeaderVisible && ((TorneRo.App)Application.Current).PWApp.DockedWindowView);
            }
        }
        public bool IsFormsUI
        {
            get
            {
                // Also false while no control is held, before loading and after release.
                bool retVal = false;
                if (m_PWCtrl is System.Windows.Forms.UserControl)
                {
                    retVal = true;
                }
                return retVal;
            }
        }
        public IQuaneVelControl PWCtrl
        {
            get
            {
                return m_PWCtrl;
            }
        }
        public override void SetLanguage(Language language)
        {
            base.SetLanguage(language);
            if (m_PWCtrl != null)
            {
                // The returned async result is neither kept nor ended; when no control is loaded
                // yet, only the base language is set.
                m_PWCtrl.BeginSetLanguage(language.SelectedLanguage.LCID, null, null);
            }
        }
        /// <summary>
        /// Runs the control's BeginUnload and EndUnload through the frame's progress dialog; the
        /// third delegate always returns true. Returns true only when the dialog returns a boxed
        /// true, so null or any non-bool result counts as not unloaded.
        /// </summary>
        private static bool FactoryShowUnloadCtrlProgress(IQuaneVelControl pwctrl)
        {
            bool retVal = false;
            Func<Object[], AsyncCallback, Object, IAsyncResult> ar = (Object[] args, AsyncCallback callback, Object lstate) => { return pwctrl.BeginUnload(callback, lstate); };
            Func<IAsyncResult, Object> aserr = (IAsyncResult x) => { return pwctrl.EndUnload(x); };
            Func<bool> asoc = () => { return true; };

            // The dialog texts are fixed literals and are not passed through the translation used
            // elsewhere.
            clsProgressWindowResources pwr = new clsProgressWindowResources("Close user interface");
            pwr.State1 = "Window will be closed.";
            pwr.State2 = "Please wait ...";
            Object tmp = ((QuaneVel.Interfaces.IQuaneVelFrameConnector)Application.Current).ShowProgressDialog(pwr, ar, aserr, asoc, false);
            if (tmp is bool)
            {
                retVal = (bool)tmp;
            }
            return (retVal);
        }
        /// <summary>
        /// When no control is given, the print type creates a print control, an internal project
        /// node is asked asynchronously and the method returns with no control, and any other
        /// source is resolved by prog id.
        /// </summary>
        private void LoadControlObject(IQuaneVelControl pwctrl)
        {
            if (pwctrl == null)
            {
                if (m_UiTyp == QuaneVelEnumUserinterfaceType.Custom_Print)
                {
                    pwctrl = new QuaneVel.Print.ctrlPWPrint();
                }
                else if (m_Source is IQuaneVelProjectNodeInt)
                {
                    // A null async result from the node is turned into an internal error instead
                    // of waiting for a callback.
                    if (((IQuaneVelProjectNodeInt)m_Source).BeginGetWindowControl(m_UiTyp, m_UiTypInfo, new AsyncCallback(GetWindowControl_Callback), null) == null)
                    {
                        throw new JALREFEN.Exceptions.QuaneVelExceptionInternalError("ctrlEmbeddedWPFControlContainer->LoadControlObject->BeginGetWindowControl returned null");
                    }
                }
                else
                {
                    String progid;
                    QuaneVelEnumWindowDisplayTyp dtyp = QuaneVelEnumWindowDisplayTyp.UserControl;
                    bool isserver = false;
                    progid = modUseCase.GetUserInterfaceProgId(m_Source, m_UiTyp, m_UiTypInfo, ref dtyp, ref isserver);
                    if (progid != "")
                    {
                        string clsid = "";
                        // An optional class id before "|" and then a prefix before "." are split
                        // off with NextString, which updates progid by reference; each stays empty
                        // when its separator is absent.
                        if (progid.IndexOf("|") >= 0)
                        {
                            clsid = clsStringUtil.NextString(ref progid, "|");
                        }
                        String c = "";
                        if (progid.IndexOf(".") >= 0)
                        {
                            c = clsStringUtil.NextString(ref progid, ".");
                        }
                        pwctrl = (IQuaneVelControl)modAssemby.LoadObject(clsid, progid, c, "IQuaneVelControl", "Window", m_Source);
                    }
                    else
                    {
                        throw new JALREFEN.Exceptions.QuaneVelExceptionInternalError("ctrlEmbeddedWPFControlContainer->LoadControlObject.GetUserInterfaceProgId returned empty control name");
                    }
                }
            }
            // pwctrl is still null on the asynchronous project-node path, so hosting is left to
            // GetWindowControl_Callback.
            if (pwctrl != null)
            {
                LoadPWControl(pwctrl);
            }
        }
        /// <summary>
        /// Does nothing when a control is already held, so a second load is ignored. Initialisation
        /// is started without a callback and ended right away, and a null result or false from
        /// EndInitialise becomes an internal error.
        /// </summary>
        private void LoadPWControl(IQuaneVelControl pwctrl)
        {
            if (m_PWCtrl == null)
            {
                try
                {
                    IAsyncResult atmp = pwctrl.BeginInitialise(this, m_Source, m_UiTyp, m_UiTypInfo, null, null);
                    if (atmp != null)
                    {
                        if (!pwctrl.EndInitialise(atmp))
                        {
                            throw new JALREFEN.Exceptions.QuaneVelExceptionInternalError("ctrlEmbeddedWPFControlContainer->LoadPWControl->EndInitialise returned false");
                        }
                    }
                    else
                    {
                        throw new JALREFEN.Exceptions.QuaneVelExceptionInternalError("ctrlEmbeddedWPFControlContainer->LoadPWControl->BeginInitialise returned null");
                    }
                    // m_PWCtrl is assigned only here, so the dispose in the catch block applies
                    // only to a control that got past initialisation.
                    m_PWCtrl = pwctrl;
                    m_LoadActive = false;
                    // A control that is neither a Forms nor a WPF user control is kept, but both
                    // hosts stay hidden.
                    if (m_PWCtrl is System.Windows.Forms.UserControl)
                    {
                        System.Windows.Forms.UserControl fctrl = m_PWCtrl as System.Windows.Forms.UserControl;
                        hostWindowsForms.Child = fctrl;
                        hostWindowsForms.Visibility = Visibility.Visible;
                    }
                    else if (m_PWCtrl is System.Windows.Controls.UserControl)
                    {
                        System.Windows.Controls.UserControl fctrl = m_PWCtrl as System.Windows.Controls.UserControl;
                        hostWindowsWPF.Content = fctrl;
                        hostWindowsWPF.Visibility = Visibility.Visible;
                    }
                }
                catch (System.Exception e)
                {
                    if (m_PWCtrl is IDisposable)
                    {
                        try
                        {
                            ((IDisposable)m_PWCtrl).Dispose();
                        }
                        catch
                        {
                        }
                        m_PWCtrl = null;
                    }
                    throw e;
                }
                finally
                {
                    // The wait panel is hidden whether hosting succeeded or threw.
                    panelWait.Visibility = Visibility.Hidden;
                }
            }
        }
        /// <summary>
        /// Disposes the control, unsubscribes from the docked view event, empties both hosts, takes
        /// the forms host out of its panel, and disposes the header's node item for project
        /// sources.
        /// </summary>
        private void ReleasePWCtrl()
        {
            if (m_PWCtrl is IDisposable)
            {
                ((IDisposable)m_PWCtrl).Dispose();
            }
            m_PWApp.DockedWindowViewChanged -= m_PWAPPDockedWindowViewChangedCallback;
            m_PWCtrl = null;
            hostWindowsWPF.Content = null;
            hostWindowsForms.Child = null;
            this.panelWindowsForms.Children.Remove(hostWindowsForms);
            if (m_HeaderVisible)
            {
                Classes.Data.clsVMNodeItem vmilocal = ctrlWindowHeader.ViewModel.NodeItem;
                if (vmilocal != null)
                {
                    // The header is cleared first so it no longer references the node item when
                    // that item is disposed.
                    ctrlWindowHeader.ViewModel.NodeItem = null;
                    ((clsBase)vmilocal).Dispose();
                }
                m_HeaderVisible = false;
            }
        }
        protected void OnPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Completion callback of the BeginUnload started in ActionUnload's non-progress branch;
        /// when the control reports true it is released. Exceptions from EndUnload are swallowed,
        /// and any other exception is shown through PWDebug.
        /// </summary>
        private void QuaneVelControlEvents_OnUnload(IAsyncResult result)
        {
            try
            {
                PWDebug.TraceIn();
                if (m_PWCtrl != null)
                {
                    try
                    {
                        if (m_PWCtrl.EndUnload(result))
                        {
                            ReleasePWCtrl();
                        }
                    }
                    catch
                    {
                    }
                }
                PWDebug.TraceOut();
            }
            catch (System.Exception e)
            {
                PWDebug.ShowException(e);
            }
        }
        #region QuaneVelObject
        /// <summary>
        /// Created on the first read and then kept for the life of the container.
        /// </summary>
        public virtual string Id
        {
            get
            {
                if (string.IsNullOrEmpty(m_Id))
                {
                    m_Id = clsGuid.GetGuid(false);
                }
                return (m_Id);
            }
        }
        // <summary>
        // Type of object
        // </summary>
        public virtual QuaneVelEnumObjectTyp ObjectTyp
        {
            get
            {
                return (QuaneVelEnumObjectTyp.None);
            }
        }
        public virtual string Version
        {
            get
            {
                // GetCallingAssembly yields the assembly of the code that reads this property.
                return System.Reflection.Assembly.GetCallingAssembly().GetName().Version.ToString();
            }
        }
        public string Caption
        {
            get
            {
                return m_Caption;
            }
        }
        public event EventHandler<QuaneVelEventActionBaseArgs> SetCaptionEvent;
        /// <summary>
        /// Runs on the thread StartAction picks, since BeginSetCaption passes no invoker. The
        /// caption is stored and SetCaptionEvent raised with success before completion; an
        /// exception from a handler completes the async result with that exception, although
        /// m_Caption has already changed.
        /// </summary>
        private void ActionSetCaption(Object state)
        {
            try
            {
                PWDebug.TraceIn();
                bool Result = false;
                // state is the ActionParameterResult1 built in BeginSetCaption, with the new
                // caption in Result1.
                ActionParameterResult1<string> ap = (ActionParameterResult1<string>)state;
                AsyncResult<bool> ar = (AsyncResult<bool>)ap.AsyncResult;
                System.Exception error = null;
                try
                {
                    m_Caption = ap.Result1;
                    Result = true;
                    if (SetCaptionEvent != null)
                    {
                        SetCaptionEvent(this, new QuaneVelEventActionBaseArgs((String)ap.InvokeId, Result, (System.Exception)error));
                    }
                }
                catch (System.Exception e)
                {
                    error = e;
                }
                // Cast to the base type to use its overload that completes with an exception.
                if (error != null)
                {
                    ((AsyncResultNoResult)ar).SetAsCompleted(error, false);
                }
                else
                {
                    ar.SetAsCompleted(Result, false);
                }
                PWDebug.TraceOut();
            }
            catch (System.Exception e)
            {
                PWDebug.ShowException(e);
            }
        }
        public IAsyncResult BeginSetCaption(String invokeid, String caption, System.AsyncCallback callback, Object state)
        {
            return AsyncResultFactory.StartAction(new ActionParameterResult1<string>(new AsyncResult<bool>(callback, state), invokeid, caption), ActionSetCaption);
        }
        public bool EndSetCaption(System.IAsyncResult asyncResult)
        {
            return AsyncResultFactory.EndActionBool(asyncResult);
        }
        /// <summary>
        /// Progress is not reported: BeginProgress returns null, EndProgress does nothing, and the
        /// cancellation token is never cancelled.
        /// </summary>
        public IAsyncResult BeginProgress(float progress, String statetext, System.AsyncCallback callback, Object state)
        {
            return null;
        }
        public void EndProgress(System.IAsyncResult asyncResult)
        {
        }
        public System.Threading.CancellationToken ProgressCancellationToken => System.Threading.CancellationToken.None;

        /// <summary>
        /// Explicit interface events are backed by private fields so the action methods can raise
        /// them directly.
        /// </summary>
        event EventHandler<QuaneVelEventActionBaseArgs> IQuaneVelWindow.ShowEvent
        {
            add
            {
                m_ShowEvent += value;
            }

            remove
            {
                m_ShowEvent -= value;
            }
        }

        event EventHandler<QuaneVelEventBaseArgs> IQuaneVelWindow.LoadedEvent
        {
            add
            {
                m_LoadedEvent += value;
            }

            remove
            {
                m_LoadedEvent -= value;
            }
        }
        /// <summary>
        /// Runs on the GUI thread through BeginShow's invoker. Result is always true, and failure
        /// travels only in error; a missing control while m_LoadActive is still true counts as
        /// success because loading is still under way.
        /// </summary>
        private void ActionShow(Object state)
        {
            try
            {
                PWDebug.TraceIn();
                bool Result = false;
                ActionParameter ap = (ActionParameter)state;
                AsyncResult<bool> ar = (AsyncResult<bool>)ap.AsyncResult;
                System.Exception error = null;
                try
                {
                    Result = true;
                    // After a failed load, with m_LoadActive false and no control, Show completes
                    // with QuaneVelExceptionUserCancel.
                    if ((m_PWCtrl == null) && (!m_LoadActive))
                    {
                        error = new JALREFEN.Exceptions.QuaneVelExceptionUserCancel();
                    }
                    else
                    {
                        // Only controls that implement IQuaneVelControl1 are told to show, and the
                        // result of their BeginShow is not awaited.
                        if (m_PWCtrl is IQuaneVelControl1)
                        {
                            ((IQuaneVelControl1)m_PWCtrl).BeginShow(null, null);
                        }
                    }
                }
                catch (System.Exception e)
                {
                    error = e;
                }
                // Show and legacy loaded handlers get the same arguments and run before the async
                // result completes, so they finish before EndShow returns.
                QuaneVelEventActionBaseArgs eargs1 = new QuaneVelEventActionBaseArgs(ap.InvokeId, Result, error);
                EventHandler<QuaneVelEventActionBaseArgs> ev1 = m_ShowEvent;
                if (ev1 != null)
                {
                    ev1(this, eargs1);
                }
                // Fire for old using methods
                EventHandler<QuaneVelEventBaseArgs> ev2 = m_LoadedEvent;
                if (ev2 != null)
                {
                    ev2(this, eargs1);
                }
                if (error != null)
                {
                    ((AsyncResultNoResult)ar).SetAsCompleted(error, false);
                }
                else
                {
                    ar.SetAsCompleted(Result, false);
                }
                PWDebug.TraceOut();
            }
            catch (System.Exception e)
            {
                PWDebug.ShowException(e);
            }
        }
        public IAsyncResult BeginShow(String invokeid, System.AsyncCallback callback, Object state)
        {
            // The GUI thread invoker makes ActionShow run where it may touch the hosted control.
            return AsyncResultFactory.StartAction(new ActionParameter(new AsyncResult<bool>(callback, state), invokeid), ActionShow, ((IQuaneVelUIKernel)((TorneRo.App)Application.Current).PWApp.PWPO).GUIThreadInvoker);
        }
        public bool EndShow(System.IAsyncResult asyncResult)
        {
            return AsyncResultFactory.EndActionBool(asyncResult);
        }
        public IQuaneVelDescriptor Source
        {
            get
            {
                return m_Source;
            }
        }
        public QuaneVelEnumUserinterfaceType UiTyp
        {
            get
            {
                return m_UiTyp;
            }
        }
        public string UiTypInfo
        {
            get
            {
                return m_UiTypInfo;
            }
        }
        event EventHandler<QuaneVelEventCancelBaseArgs> IQuaneVelWindow.UnloadValidEvent
        {
            add
            {
                m_UnloadValidEvent += value;
            }

            remove
            {
                m_UnloadValidEvent -= value;
            }
        }
        event EventHandler<QuaneVelEventActionBaseArgs> IQuaneVelWindow.UnloadEvent
        {
            add
            {
                m_UnloadEvent += value;
            }

            remove
            {
                m_UnloadEvent -= value;
            }
        }
        /// <summary>
        /// Asks UnloadValidEvent handlers whether to proceed, then unloads the control either under
        /// the progress dialog or by polling its own unload. On success the window is removed from
        /// the application's window list. UnloadEvent is raised and the async result completed in
        /// every case, and m_Result is cleared last.
        /// </summary>
        private void ActionUnload(Object state)
        {
            try
            {
                PWDebug.TraceIn();
                Exception error = null;
                bool Result = false;
                ActionParameterResult1<bool> ap = state as ActionParameterResult1<bool>;
                AsyncResult<bool> ar = ap.AsyncResult as AsyncResult<bool>;
                bool showprogress = ap.Result1;
                try
                {
                    if (m_PWCtrl != null)
                    {
                        QuaneVelEventCancelBaseArgs pac = new QuaneVelEventCancelBaseArgs(ap.InvokeId);
                        EventHandler<QuaneVelEventCancelBaseArgs> ev = m_UnloadValidEvent;
                        if (ev != null)
                        {
                            ev(this, pac);
                        }
                        // Any handler that sets Cancel vetoes the unload, and Result false also
                        // skips RemoveWindow below.
                        Result = !pac.Cancel;
                        if (Result)
                        {
                            // showprogress is the verbose flag passed to BeginUnload; the dialog
                            // path is used only for project-node sources.
                            if (showprogress && ((m_Source as IQuaneVelProjectNode) != null))
                            {
                                Result = FactoryShowUnloadCtrlProgress(m_PWCtrl);
                                // m_PWCtrl is checked again because the control may already have
                                // been released by the time the dialog returns.
                                if (Result && (m_PWCtrl != null))
                                {
                                    ReleasePWCtrl();
                                }
                            }
                            else
                            {
                                if (m_PWCtrl != null)
                                {
                                    IAsyncResult ar2 = m_PWCtrl.BeginUnload(new System.AsyncCallback(QuaneVelControlEvents_OnUnload), null);
                                    if (ar2 != null)
                                    {
                                        // Polls instead of blocking: each pass runs an empty
                                        // delegate at Background priority, which lets the
                                        // dispatcher handle higher-priority work, including a
                                        // CancelUnload call, while waiting.
                                        do
                                        {
                                            if (ar2.IsCompleted)
                                            {
                                                if (m_PWCtrl != null)
                                                {
                                                    // Result is whatever the control's EndUnload
                                                    // reports; the completion callback may release the
                                                    // control as well.
                                                    Result = m_PWCtrl.EndUnload(ar2);
                                                }
                                                break;
                                            }
                                            else
                                            {
                                                // A cancel ends the wait with Result false and keeps
                                                // the control, but it does not stop the control's
                                                // own unload. If that unload later ends with true,
                                                // QuaneVelControlEvents_OnUnload still releases the
                                                // control.
                                                if (m_CancelUnload)
                                                {
                                                    Result = false;
                                                    break;
                                                }
                                                System.Windows.Application.Current.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Background, new Action(delegate { }));
                                            }
                                        }
                                        while (true);
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // With no control there is nothing to unload, so the unload counts as
                        // successful.
                        Result = true;
                    }
                    // Only a successful unload takes the window out of the application's window
                    // list.
                    if (Result)
                    {
                        ((clsPWPO)((TorneRo.App)Application.Current).PWApp.PWPO).RemoveWindow(this);
                    }
                }
                catch (System.Exception e)
                {
                    error = e;
                }
                // Raised on failure too, carrying Result and any error, before the async result
                // completes.
                if (m_UnloadEvent != null)
                {
                    m_UnloadEvent(this, new QuaneVelEventActionBaseArgs(ap.InvokeId, Result, error));
                }

                if (error == null)
                {
                    ar.SetAsCompleted(Result, false);
                }
                else
                {
                    ((AsyncResultNoResult)ar).SetAsCompleted(error, false);
                }
                // Cleared last; until then every further BeginUnload is served by
                // ActionUnloadAlreadyStarted.
                lock (m_LockObject)
                {
                    m_Result = null;
                }
                PWDebug.TraceOut();
            }
            catch (System.Exception e)
            {
                PWDebug.ShowException(e);
            }
        }
        /// <summary>
        /// Serves a BeginUnload made while another unload runs: it raises UnloadEvent and completes
        /// with true at once, without waiting for or checking the running unload.
        /// </summary>
        private void ActionUnloadAlreadyStarted(Object state)
        {
            try
            {
                PWDebug.TraceIn();
                ActionParameter ap = state as ActionParameter;
                AsyncResult<bool> ar = ap.AsyncResult as AsyncResult<bool>;
                if (m_UnloadEvent != null)
                {
                    m_UnloadEvent(this, new QuaneVelEventActionBaseArgs(ap.InvokeId, true, null));
                }
                ar.SetAsCompleted(true, false);
                PWDebug.TraceOut();
            }
            catch (System.Exception e)
            {
                PWDebug.ShowException(e);
            }
        }
        /// <summary>
        /// The plain interface's unload is always verbose.
        /// </summary>
        IAsyncResult IQuaneVelWindow.BeginUnload(String invokeid, System.AsyncCallback callback, Object state)
        {
            return ((IQuaneVelWindow1)this).BeginUnload(invokeid, true, callback, state);
        }
        /// <summary>
        /// The first call finds m_Result null, stores its result and starts ActionUnload; a call
        /// before that ends gets a fresh result completed by ActionUnloadAlreadyStarted. A
        /// non-verbose unload passes no invoker and skips the progress dialog.
        /// </summary>
        IAsyncResult IQuaneVelWindow1.BeginUnload(String invokeid, bool verbose, System.AsyncCallback callback, Object state)
        {
            IAsyncResult retVal = null;
            // Only one Unload active!
            bool start = false;
            lock (m_LockObject)
            {
                if (m_Result == null)
                {
                    m_Result = new AsyncResult<bool>(callback, state);
                    m_CancelUnload = false;
                    start = true;
                    retVal = m_Result;
                }
                else
                {
                    retVal = new AsyncResult<bool>(callback, state);
                }
            }
            IQuaneVelGUIThreadInvoker invoker = ((IQuaneVelUIKernel)((TorneRo.App)Application.Current).PWApp.PWPO).GUIThreadInvoker;
            if (start)
            {
                AsyncResultFactory.StartAction(new ActionParameterResult1<bool>(retVal, invokeid, verbose), ActionUnload, verbose ? invoker : null);
            }
            else
            {
                AsyncResultFactory.StartAction(new ActionParameterResult1<bool>(retVal, invokeid, verbose), ActionUnloadAlreadyStarted, invoker);
            }
            return (retVal);
        }

        /// <summary>
        /// Only the result of the running unload can be cancelled; any other result, including one
        /// from a duplicate call, yields false.
        /// </summary>
        bool IQuaneVelWindow1.CancelUnload(System.IAsyncResult result)
        {
            bool retVal = false;
            lock (m_LockObject)
            {
                if (m_Result == result)
                {
                    m_CancelUnload = true;
                    retVal = true;
                }
            }
            return retVal;
        }
        bool IQuaneVelWindow.EndUnload(System.IAsyncResult asyncResult)
        {
            return AsyncResultFactory.EndActionBool(asyncResult);
        }
        /// <summary>
        /// Throws on every read.
        /// </summary>
        public QuaneVelEnumWindowTyp WindowTyp
        {
            get
            {
                throw new NotSupportedException();
            }
        }

        #endregion
        #region Intern methods and events
        /// <summary>
        /// Completion of the BeginGetWindowControl started in LoadControlObject. It re-posts itself
        /// to the GUI thread when called elsewhere, because it touches controls. Afterwards loading
        /// is marked over and the wait panel hidden, whatever the outcome.
        /// </summary>
        private void GetWindowControl_Callback(IAsyncResult result)
        {
            if (((IQuaneVelUIKernel)((TorneRo.App)System.Windows.Application.Current).PWApp.PWPO).GUIThreadInvoker.InvokeRequired)
            {
                ((IQuaneVelUIKernel)((TorneRo.App)System.Windows.Application.Current).PWApp.PWPO).GUIThreadInvoker.BeginInvoke(new Action<IAsyncResult>(GetWindowControl_Callback), result);
                return;
            }
            System.Exception error = null;
            try
            {
                IQuaneVelControl pwctrl = ((IQuaneVelProjectNodeInt)m_Source).EndGetWindowControl(result);
                if (pwctrl != null)
                {
                    LoadPWControl(pwctrl);
                }
                else
                {
                    error = new JALREFEN.Exceptions.QuaneVelExceptionInternalError("ctrlEmbeddedWPFControlContainer->GetWindowControl_Callback->EndGetWindowControl returned null or unsupported control type");
                }
            }
            catch (System.Exception e)
            {
                error = e;
            }
            m_LoadActive = false;
            panelWait.Visibility = Visibility.Hidden;
            if (error != null)
            {
                // Exit called if user canceled
                if (error is JALREFEN.Exceptions.QuaneVelExceptionUserCancel)
                {
                    // A verbose unload with a fresh GUID as invoke id, ended straight away through
                    // EndUnload.
                    IAsyncResult ar = ((IQuaneVelWindow)this).BeginUnload(clsGuid.GetGuid(false), null, null);
                    if (ar == null)
                    {
                        error = new System.Exception("GetWindowControl_Callback: BeginUnload returned null");
                    }
                    else
                    {
                        try
                        {
                            if (!((IQuaneVelWindow)this).EndUnload(ar))
                            {
                                error = new System.Exception("GetWindowControl_Callback: EndUnload returned false");
                            }
                            else
                            {
                                error = null;
                            }
                        }
                        catch (System.Exception e)
                        {
                            error = e;
                        }
                    }
                }
                if (error != null)
                {
                    string errmsg = "";
                    // Reached for a user cancel only when EndUnload itself threw that exception.
                    if (error is JALREFEN.Exceptions.QuaneVelExceptionUserCancel)
                    {
                        errmsg = "Userinteface initialization was canceled by user.";
                    }
                    else
                    {
                        errmsg = error.Message;
                    }
                    // Each "%s1" in the label's text is replaced with the message; the replaced
                    // text becomes the new content, so the placeholder is gone after the first
                    // error.
                    lblLoadError.Content = lblLoadError.Content.ToString().Replace("%s1", errmsg);
                    lblLoadError.Visibility = Visibility.Visible;

                }
            }
        }
        /// <summary>
        /// Raised by the application when its docked window view changes, so bindings read
        /// HeaderVisible again.
        /// </summary>
        private void PWApp_DockedWindowViewChanged(Object sender, EventArgs e)
        {
            OnPropertyChanged("HeaderVisible");
        }
        #endregion

    }
}
