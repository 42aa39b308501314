/*
 * Window that hosts one user control, either Windows Forms or WPF. The control can come from the
 * caller, be created synchronously (the print control, or a catalogue item loaded by prog id from
 * an assembly) or be requested asynchronously from a project node, whose callback moves to the GUI
 * thread before loading it. LoadPWControl initialises the control, places it in the matching host
 * and hides the wait panel. Closing the window detaches the control and disposes it. After the
 * content first renders, a short timer raises the optional loaded callback once.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Automation;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Markup;
using System.Windows.Media.Animation;
using System.Windows.Media.Effects;
using System.Windows.Media.Media3D;
using System.Windows.Media.TextFormatting;
using System.Windows.Shell;

using System.Windows.Forms;

using TorneRo;

using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;
using PWUtil.WPF.Classes.GridControl;

namespace QuaneVel.Windows
{
    /// <summary>
    /// used to show user controls of type Windows-Forms or WPF 
    /// </summary>
    public partial class wpfQuaneVelDialog : wndPWBaseWindow
    {
        /// <summary>
        /// The hosted control, set only after initialisation succeeds; while it is set,
        /// LoadPWControl ignores any further control.
        /// </summary>
        private IQuaneVelControl m_PWCtrl;
        /// <summary>
        /// Optional callback raised once after the first render and then cleared, so it cannot fire
        /// again.
        /// </summary>
        private EventHandler<JALREFEN.EventArgs.QuaneVelEventWindowArgs> m_WindowloadedCallback;
        /// <summary>
        /// Non-null while a tick is pending, which stops OnContentRendered from starting a second
        /// timer.
        /// </summary>
        private System.Windows.Threading.DispatcherTimer m_Timer;
        /// <summary>
        /// Sent as the id in the loaded-callback arguments.
        /// </summary>
        private string m_InvokeId = "";
        private readonly object m_LockObject = new object();

        /// <summary>
        /// Constructor
        /// create an instance of the user control
        /// </summary>
        /// <param name="src">the node the control belongs to</param>
        /// <param name="uityp">type af the user control</param>
        /// <param name="uitypinfo">extended information needed to show the control</param>
        /// <param name="windowloadedcallback">optional callback raised if window initial opened</param>
        /// <param name="pwctrl">optional if specified gui will be created using this control</param>
        public wpfQuaneVelDialog( IQuaneVelDescriptor src, QuaneVelEnumUserinterfaceType uityp, string uitypinfo, EventHandler<JALREFEN.EventArgs.QuaneVelEventWindowArgs> windowloadedcallback, IQuaneVelControl pwctrl )
            : base( null, src, uityp, uitypinfo )
        {
            InitializeComponent();
            AddTranslateControl(this);
            AddTranslateControl(lblCreationActive);
            SetLanguage(((TorneRo.App)App.Current).MainLanguage);

            m_WindowloadedCallback = windowloadedcallback;

            // A control supplied by the caller skips all lookup and is loaded directly.
            if ( pwctrl == null )
            {
                //create control synchronously or asynchronously
                LoadControlObject();
            }
            else
            {
                LoadPWControl( pwctrl );
            }
        }

        /// <summary>
        /// create gui asynchronously
        /// </summary>
        private void LoadControlObject()
        {
            IQuaneVelControl pwctrl = null;

            // Three sources are possible: the print control is created here, a project node builds
            // its control asynchronously, and anything else is treated as a catalogue item and
            // loaded by prog id.
            if ( UiTyp == QuaneVelEnumUserinterfaceType.PRINT )
            {
                //printing needs to be done on GUI thread
                pwctrl = new QuaneVel.Print.ctrlPWPrint();
            }
            else if ( Source is IQuaneVelProjectNodeInt )
            {
                //the user interface is an item of the project tree
                if ( ((IQuaneVelProjectNodeInt)Source).BeginGetWindowControl( UiTyp, UiTypInfo, GetWindowControl_Callback, null ) == null )
                    throw new JALREFEN.Exceptions.QuaneVelExceptionInternalError("wpfQuaneVelDialog->LoadControlObject->BeginGetWindowControl returned null");
            }
            else
            {
                //the user interface is an item of the catalogue
                QuaneVelEnumWindowDisplayTyp windisplaytyp = default(QuaneVelEnumWindowDisplayTyp);
                bool modal = false;
                // GetUserInterfaceProgId also fills the display type and modal flag through ref
                // parameters, but only the returned prog id is used here; an empty id ends in an
                // internal-error exception.
                string progid = modUseCase.GetUserInterfaceProgId( Source, UiTyp, UiTypInfo, ref windisplaytyp, ref modal );
                if ( progid != "" )
                {
                    string asmb = "";
                    // A '|' in the prog id marks an assembly part and a '.' marks a namespace
                    // part; each is taken with NextString, which gets progid by ref, and without
                    // its separator the part stays an empty string.
                    if ( progid.IndexOf( "|" ) >= 0 )
                        asmb = PWUtil5.clsStringUtil.NextString( ref progid, "|" );

                    string nspc = "";
                    if ( progid.IndexOf( "." ) >= 0 )
                        nspc = PWUtil5.clsStringUtil.NextString(ref progid, "." );

                    // LoadObject receives the assembly, class and namespace parts plus the
                    // interface name; a non-null result of another type makes the cast throw.
                    pwctrl = (IQuaneVelControl)modAssemby.LoadObject( asmb, progid, nspc, "IQuaneVelControl", "Window", Source );
                }
                else
                {
                    throw new JALREFEN.Exceptions.QuaneVelExceptionInternalError("wpfQuaneVelDialog->modUseCase.GetUserInterfaceProgId returned empty control name");
                }
            }

            // In the project-node branch pwctrl is still null here, because that control arrives
            // later through GetWindowControl_Callback.
            if ( pwctrl != null )
            {
                LoadPWControl( pwctrl );
            }
        }

        /// <summary>
        /// Load given control into the dialog
        /// </summary>
        /// <param name="pwctrl"></param>
        private void LoadPWControl(IQuaneVelControl pwctrl)
        {
            // Guard so that the dialog holds at most one control while m_PWCtrl is set; later
            // calls do nothing.
            if ( m_PWCtrl == null )
            {
                try
                {
                    //initalise instance
                    var res = pwctrl.BeginInitialise(this, Source, UiTyp, UiTypInfo, null, null);
                    // Begin and End are called back to back, so initialisation finishes before the
                    // control is stored; a null handle or a false result both raise an
                    // internal-error exception.
                    if (res != null)
                    {
                        if(pwctrl.EndInitialise(res) == false)
                            throw new JALREFEN.Exceptions.QuaneVelExceptionInternalError("wpfQuaneVelDialog->LoadPWControl->EndInitialise returned false");
                    }
                    else
                        throw new JALREFEN.Exceptions.QuaneVelExceptionInternalError("wpfQuaneVelDialog->LoadPWControl->BeginInitialise returned null");
                    //
                    m_PWCtrl = pwctrl;
                    //show user control in dialog
                    if (m_PWCtrl is System.Windows.Forms.UserControl)
                    {
                        //Windows.Forms
                        System.Windows.Forms.UserControl userctrl = m_PWCtrl as System.Windows.Forms.UserControl;
                        // The host that receives the control is made visible; a control of neither
                        // type is still stored but is not shown.
                        hostWindowsForms.Child = userctrl;
                        hostWindowsForms.Visibility = Visibility.Visible;
                    }
                    else if (m_PWCtrl is System.Windows.Controls.UserControl)
                    {
                        //WPF
                        System.Windows.Controls.UserControl userctrl = m_PWCtrl as System.Windows.Controls.UserControl;
                        hostWindowsWPF.Content = userctrl;
                        hostWindowsWPF.Visibility = Visibility.Visible;
                    }
                }
                catch(Exception ex)
                {
                    // Errors from Dispose are swallowed so that the exception rethrown below is
                    // the one from loading.
                    if (m_PWCtrl is IDisposable)
                    {
                        try
                        {
                            ((IDisposable)m_PWCtrl).Dispose();
                        }
                        catch { }
                    }

                    // The finally block still runs and hides the wait panel before the exception
                    // reaches the caller.
                    throw ex;
                }
                finally
                {
                    //hide WAIT screen
                    panelWait.Visibility = Visibility.Hidden;
                }
            }
        }

        /// <summary>
        /// callback on window rendered
        /// </summary>
        /// <param name="e"></param>
        protected override void OnContentRendered(EventArgs e)
        {
            base.OnContentRendered(e);
            // The timer starts only on the first render and only if a loaded callback was given;
            // after it fires, the callback is null, so later renders start nothing.
            if (m_Timer == null && m_WindowloadedCallback != null)
            {
                m_Timer = new System.Windows.Threading.DispatcherTimer();
                // The DispatcherTimer delays the callback to a later dispatcher tick instead of
                // raising it inside OnContentRendered.
                m_Timer.Interval = TimeSpan.FromMilliseconds( 10 );
                m_Timer.Tick += Timer_Tick;
                m_Timer.Start();
            }
        }

        /// <summary>
        /// callback on window handle created
        /// </summary>
        /// <param name="e"></param>
        protected override void OnSourceInitialized(EventArgs e)
        {
            PWUtil.WPF.Classes.General.clsWindowHelper.RemoveIcon(this);
        }

        /// <summary>
        /// window closing event
        /// </summary>
        /// <param name="e"></param>
        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            //unreference user controls
            hostWindowsWPF.Content = null;
            // Both hosts drop their reference before disposal, and the Forms host is also removed
            // from its panel.
            hostWindowsForms.Child = null;
            //remove Windows.Forms user control from visual tree
            panelWindowsForms.Children.Remove(hostWindowsForms);
            //release Windows.Forms user control
            if (m_PWCtrl != null)
            {
                // Errors from Dispose are ignored so that closing continues and base.OnClosing
                // still runs.
                if (m_PWCtrl is IDisposable)
                {
                    try
                    {
                        ((IDisposable)m_PWCtrl).Dispose();
                    }
                    catch { }
                }
                //
                m_PWCtrl = null;
            }

            base.OnClosing(e);
        }

        #region [ Callbacks ]

        /// <summary>
        /// callback method for asynchronous creation of Windows.Forms userdialogs
        /// </summary>
        /// <param name="result"></param>
        private void GetWindowControl_Callback(IAsyncResult result)
        {
            // The asynchronous completion may arrive off the GUI thread; if so, the same callback
            // is queued on the GUI thread through the kernel's invoker and this call returns, so
            // everything below runs on the GUI thread.
            if(((IQuaneVelUIKernel)((TorneRo.App)App.Current).PWApp.PWPO).GUIThreadInvoker.InvokeRequired == true)
            {
                ((IQuaneVelUIKernel)((TorneRo.App)App.Current).PWApp.PWPO).GUIThreadInvoker.BeginInvoke((Action<IAsyncResult>)GetWindowControl_Callback, new object[] { result });
                return;
            }

            // Errors are collected here rather than thrown: a null control and any exception,
            // including one from LoadPWControl, all end up in the load-error label.
            Exception ex = null;

            try
            {
                //get user control
                IQuaneVelControl pwctrl = ((IQuaneVelProjectNodeInt)Source).EndGetWindowControl( result );
                if (pwctrl != null) //PrintDocument doesn't implement IQuaneVelControl so we check for null
                {
                    LoadPWControl( pwctrl );
                }
                else
                {
                    ex = new JALREFEN.Exceptions.QuaneVelExceptionInternalError("wpfQuaneVelDialog->GetWindowControl_Callback->EndGetWindowControl returned null or unsupported control type");
                }
            }
            catch(Exception ex1)
            {
                ex = ex1;
            }

            //hide WAIT screen
            panelWait.Visibility = Visibility.Hidden;

            if (ex != null)
            {
                // The label's text holds a %s placeholder that is replaced with the message, e.g.
                // "Load failed: %s" with the message "Timeout" shows "Load failed: Timeout".
                lblLoadError.Content = lblLoadError.Content.ToString().Replace("%s", ex.Message );
                lblLoadError.Visibility = Visibility.Visible;
            }
        }

        /// <summary>
        /// timer callback for sending loaded callback
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void Timer_Tick(object sender, EventArgs e)
        {
            System.Windows.Threading.DispatcherTimer timer = sender as System.Windows.Threading.DispatcherTimer;
            if (timer != null)
            {                
                // Stopping the timer and removing the handler make the tick a one-shot.
                timer.Stop();
                timer.Tick -= Timer_Tick;

                if (m_WindowloadedCallback != null)
                {
                    // BeginInvoke raises the callback asynchronously, with this window as sender
                    // and also inside the arguments; clearing the callback and the timer
                    // afterwards prevents a second call.
                    m_WindowloadedCallback.BeginInvoke(this, new JALREFEN.EventArgs.QuaneVelEventWindowArgs( m_InvokeId, this ), null, null);
                    m_WindowloadedCallback = null;
                    m_Timer = null;
                }
            }
        }
        #endregion
    }
}
