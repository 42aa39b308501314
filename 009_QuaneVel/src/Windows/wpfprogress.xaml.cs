/*
 * Shows a progress window whose texts come from a clsVMProgress view model and reports progress
 * and cancellation for a running operation. After the first render, a one-shot timer calls the
 * windowloaded callback asynchronously, and when that callback finishes the cancellation source is
 * disposed. BeginProgress queues ActionProgress, which stores the values and, unless cancellation
 * was requested, posts GUIThreadProgress to update the view model. The Cancel button requests
 * cancellation and starts the base class unload.
 */
using System;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using QuaneVel.Classes.ViewModel;
using TorneRo;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using PWUtil5;
using JALREFEN.Enumerations;
using QuaneVel.Windows;
using PWUtil.WPF.Classes;

namespace QuaneVel.Windows
{
	public partial class wpfProgress : wndPWBaseWindow
    {
		/// <summary>
		/// Guarded by m_LockObject and set to null once the windowloaded callback has finished;
		/// from then on ProgressCancellationToken returns CancellationToken.None and ActionProgress
		/// sees no cancel.
		/// </summary>
		private CancellationTokenSource m_CancelTokenSource;
		private string m_InvokeId = "";
		private object m_LockObject = new object();
		private float m_Progress;
		private clsVMProgress m_Viewmodel;
		private EventHandler<QuaneVelEventWindowArgs> m_WindowloadedCallback;
		private string m_StateText = "";
		private DispatcherTimer m_Timer;
		private bool m_DispatcherActive;

		public wpfProgress(string id, string invokeid, EventHandler<QuaneVelEventWindowArgs> windowloadedcallback, string title, IQuaneVelDescriptor src)
			: base(id, src, QuaneVelEnumUserinterfaceType.Progress, "")
		{
			InitializeComponent();

			AddTranslateControl(lblInfo);
			AddTranslateControl(btCancel);

			SetLanguage(((App)Application.Current).MainLanguage);

			m_InvokeId = invokeid;
			m_WindowloadedCallback = windowloadedcallback;
				
			m_Viewmodel = new clsVMProgress();
			m_Viewmodel.Title = title;
			m_CancelTokenSource = new CancellationTokenSource();

			DataContext = m_Viewmodel;
		}

		protected override void SetText(string text)
		{
			m_Viewmodel.Title = text;
		}

		protected override string GetText()
		{
			return m_Viewmodel.Title;
		}

		#region Methods

		protected override void OnSourceInitialized(EventArgs e)
		{
			PWUtil.WPF.Classes.General.clsWindowHelper.RemoveIcon(this);
			PWUtil.WPF.Classes.General.clsWindowHelper.RemoveCloseButton(this);
		}

		protected override void OnContentRendered(EventArgs e)
		{
			base.OnContentRendered(e);
			// Runs once: the null check stops a later render from making another timer, and
			// Timer_Tick stops it on the first tick, about 10 ms after the first render.
			if (m_Timer == null)
			{
				m_Timer = new DispatcherTimer();
				m_Timer.Interval = TimeSpan.FromMilliseconds(10);
				m_Timer.Tick += Timer_Tick;
				m_Timer.Start();
			}
		}

		public override QuaneVelEnumWindowTyp WindowTyp
		{
			get
			{
				return QuaneVelEnumWindowTyp.Progress;
			}
		}
		#endregion


		#region progress

		private void GUIThreadProgress()
		{
			try
			{
				// Clamped to 0..100 and rounded by the "0" format: 150 shows "100%", 42.6 shows
				// "43%", and 0 or less shows an empty text.
				float prog = m_Progress;
				if (prog < 0)
				{
					prog = 0;
				}
				else if (prog > 100)
				{
					prog = 100;
				}
				if (prog > 0)
				{
					m_Viewmodel.ProgressText = prog.ToString("0") + "%";
				}
				else
				{
					m_Viewmodel.ProgressText = "";
				}
				m_Viewmodel.StateText = m_StateText;
				// Invoking an empty delegate at Background priority and waiting for it lets queued
				// work of higher priority, such as rendering the new texts, run first; the flag
				// blocks a second such wait while one is active.
				if (!m_DispatcherActive)
				{
					m_DispatcherActive = true;
					Application.Current.Dispatcher.Invoke(DispatcherPriority.Background,
					(Action)delegate
					{
					});
				}
			}
			catch (Exception)
			{
			}
			m_DispatcherActive = false;
		}

		/// <summary>
		/// BeginProgress passes no invoker, so this only stores the values and posts
		/// GUIThreadProgress, keeping view-model changes on the GUI thread. After a cancel request
		/// the result is false and the display is left unchanged.
		/// </summary>
		private void ActionProgress(object state)
		{
			try
			{
				PWDebug.TraceIn();
				bool result = false;
				var actRes = state as ActionParameterResult2<float, string>;
				var ar = actRes.AsyncResult as AsyncResult<bool>;

				Exception ex = null;
				try
				{
					m_Progress = actRes.Result1;
					m_StateText = actRes.Result2;

					bool cancel = false;
					lock (m_LockObject)
					{
						if (m_CancelTokenSource != null)
						{
							cancel = m_CancelTokenSource.IsCancellationRequested;
						}
					}
					if (!cancel)
					{
						((App)Application.Current).PWApp.PWPO.GUIThreadInvoker.BeginInvoke((Action)GUIThreadProgress);
						result = true;
					}
				}
				catch (Exception e1)
				{
					ex = e1;
				}

				if (ex == null)
				{
					ar.SetAsCompleted(result, false);
				}
				else
				{
					ar.SetAsCompleted(ex, false);
				}
				PWDebug.TraceOut(null);
			}
			catch (Exception e)
			{
				PWDebug.ShowException(e);
			}
		}

		public override IAsyncResult BeginProgress(float progress, string statetext, AsyncCallback callback, object state)
		{
			return AsyncResultFactory.StartAction(
			new ActionParameterResult2<float, string>(new AsyncResult<bool>(callback, state), "", progress, statetext),
			new WaitCallback(ActionProgress));
		}

		public override void EndProgress(IAsyncResult asyncResult)
		{
			AsyncResultFactory.EndActionBool(asyncResult);
		}

		public override CancellationToken ProgressCancellationToken
		{
			get
			{
				CancellationToken ct = CancellationToken.None;
				lock (m_LockObject)
				{
					if (m_CancelTokenSource != null)
					{
						ct = m_CancelTokenSource.Token;
					}
				}
				return ct;
			}
		}
		#endregion

		private void btCancel_Click(object sender, RoutedEventArgs e)
		{
			// Cancels first, so later progress calls return false, then starts the base unload
			// with a fresh invoke id and no callback; UnloadValidEvent handlers can still veto the
			// close.
			lock (m_LockObject)
			{
				if (m_CancelTokenSource != null)
				{
					m_CancelTokenSource.Cancel(false);
				}
			}
			BeginUnload(clsGuid.GetGuid(false), null, null);
		}

		private void Timer_Tick(object sender, EventArgs e)
		{
			DispatcherTimer timer = sender as DispatcherTimer;
			if (timer != null)
			{
				timer.Stop();

				if (m_WindowloadedCallback != null)
				{
					m_WindowloadedCallback.BeginInvoke(this, new QuaneVelEventWindowArgs(m_InvokeId, this), WindowLoadedDone_Callback, null);
				}
			}
		}

		private void WindowLoadedDone_Callback(IAsyncResult ar)
		{
			lock (m_LockObject)
			{
				if (m_CancelTokenSource != null)
				{
					m_CancelTokenSource.Dispose();
					m_CancelTokenSource = null;
				}
			}
		}
	}
}
