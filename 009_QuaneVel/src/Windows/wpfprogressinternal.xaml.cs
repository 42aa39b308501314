/*
 * Runs an asynchronous operation behind a modal progress dialog and returns its result.
 * FactoryShowDialog stores the begin, end and cancel delegates and arguments, then blocks in
 * ShowDialog. A one-shot timer started when the window handle is created calls the begin delegate,
 * and its completion callback stores the end result and closes the window on the GUI thread. The
 * returned value is defaultreturn unless the end delegate returns a value without throwing.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using TorneRo;
using JALREFEN.Interfaces;
using QuaneVelWindow = JALREFEN.Interfaces.IQuaneVelWindow;
using QuaneVel.Classes.ViewModel;
using PWUtil.WPF.Classes.General;

namespace QuaneVel.Windows
{
	public partial class wpfProgressInternal : PWUtil.WPF.Windows.wndBaseWpf
    {
		private clsVMProgressInternal m_Viewmodel;
		private Func<bool> m_CancelAction;
		private Func<object[], AsyncCallback, object, IAsyncResult> m_BeginAction;
		private Func<IAsyncResult, object> m_EndAction;
		private object[] m_Args;
		private object m_Result;
		private bool m_Closed;

		public static object FactoryShowDialog(Window parent, clsProgressWindowResources resources, Func<object[], AsyncCallback, object, IAsyncResult> beginaction, Func<IAsyncResult, Object> endaction, Func<bool> cancelaction, object defaultreturn, params object[] args)
		{
			wpfProgressInternal wpf = new wpfProgressInternal();

			wpf.m_Viewmodel = new clsVMProgressInternal(resources, cancelaction != null);
			wpf.m_CancelAction = cancelaction;
			wpf.m_BeginAction = beginaction;
			wpf.m_EndAction = endaction;
			wpf.m_Args = args;
			wpf.m_Result = defaultreturn;
			wpf.Owner = parent;
			
			wpf.ShowDialog();

			var ret = wpf.m_Result;
			if (parent != null)
			{
				PWUtil.WPF.Classes.General.clsWPFWindowHelper.BringWindowToFront(parent);
			}
			return ret;
		}

		private wpfProgressInternal()
		{
            InitializeComponent();

            AddTranslateControl(this);
            AddTranslateControl(lblState1);
            AddTranslateControl(lblState2);
            AddTranslateControl(btCancel);

            SetLanguage(((App)Application.Current).MainLanguage);
		}

		#region Methods

		protected override void OnSourceInitialized(EventArgs e)
		{
			DataContext = m_Viewmodel;

			PWUtil.WPF.Classes.General.clsWindowHelper.RemoveIcon(this);
			PWUtil.WPF.Classes.General.clsWindowHelper.RemoveCloseButton(this);

			DispatcherTimer timer = new DispatcherTimer();
			timer.Interval = TimeSpan.FromMilliseconds(10);
			timer.Tick += Timer_Tick;
			timer.Start();
		}
		#endregion


		#region Events

		protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
		{
			// A close that CloseWindow did not start, so DialogResult is not true, asks the cancel
			// delegate: false keeps the window open, and with no cancel delegate the window
			// closes.
			if (DialogResult != true)
			{
				if (m_CancelAction != null)
				{
					if (m_CancelAction() == false)
					{
						e.Cancel = true;
					}
				}
			}
			base.OnClosing(e);
		}

		protected override void OnClosed(EventArgs e)
		{
			m_Closed = true;
			base.OnClosed(e);
		}

		private void Timer_Tick(object sender, EventArgs e)
		{
			DispatcherTimer timer = sender as DispatcherTimer;
			if (timer != null)
			{
				timer.Stop();

				m_BeginAction(m_Args, BeginAction_FinishCallback, null);
			}
		}
		private void BeginAction_FinishCallback(IAsyncResult ar)
		{
			if (m_EndAction != null)
			{
				try
				{
					// An exception from the end delegate is discarded, and m_Result keeps the
					// default return value.
					m_Result = m_EndAction(ar);
				}
				catch
				{
				}
			}
			// The begin delegate may complete on another thread, so closing is posted to the GUI
			// thread when needed.
			if (((App)Application.Current).PWApp.PWPO.GUIThreadInvoker.InvokeRequired)
			{
				((App)Application.Current).PWApp.PWPO.GUIThreadInvoker.BeginInvoke((Action)CloseWindow);
			}
			else
			{
				CloseWindow();
			}
		}

		private void CloseWindow()
		{
			// The window may already be closed by an accepted cancel, and m_Closed keeps
			// DialogResult and Close from running on it again.
			if (m_Closed)
			{
				return;
			}
			DialogResult = true;
			Close();
		}
		#endregion
	}
}
