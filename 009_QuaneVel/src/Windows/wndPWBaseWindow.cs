/*
 * Gives windows a common base for IQuaneVelWindow1. Each caption change, show and unload request
 * starts with a Begin method, runs as a WaitCallback action handed to AsyncResultFactory together
 * with the PWPO GUI thread invoker, and is finished with the matching End method. Each action does
 * its work and records either success or the caught exception. It then raises its event with the
 * invoke id and completes the AsyncResult<bool> that the End method reads. Version, Company and
 * the icons are forwarded to one clsPWBaseCls object created per window, while subclasses change
 * caption storage and progress reporting through the virtual members.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows;
using QuaneVel.Classes.ViewModel;
using TorneRo;
using JALREFEN.EventArgs;
using JALREFEN.Exceptions;
using PWUtil5;
using PWUtil.WPF.Windows;
using JALREFEN.Interfaces;
using JALREFEN.Enumerations;
using PWUtil5.UiCommands;
using PWUtil.WPF.Classes.GridControl;
using PWUtil.WPF.Converters;
using System.Windows.Controls;

namespace QuaneVel.Windows
{
	public class wndPWBaseWindow : wndBaseWpf, IQuaneVelWindow1
	{
		private string m_Id = "";
		private clsPWBase m_PWBase;
		private IQuaneVelDescriptor m_PWBaseDesc;
		private IQuaneVelInfomation m_PWBaseInfo;
		private IQuaneVelDescriptor m_Source;
		private QuaneVelEnumUserinterfaceType m_UiTyp;
		private string m_UiTypInfo;

		/// <summary>
		/// A null or empty id is replaced by a value from clsGuid.GetGuid, so callers may pass no
		/// id and still get one.
		/// </summary>
		public wndPWBaseWindow(string id, IQuaneVelDescriptor src, QuaneVelEnumUserinterfaceType typ, string typinfo)
		{
			if (string.IsNullOrEmpty(id))
			{
				m_Id = clsGuid.GetGuid(false);
			}
			else
			{
				m_Id = id;
			}
			// One object serves as both descriptor and information source, and Version, Company,
			// CompanyIcon and Icon all read from it.
			m_PWBase = new clsPWBaseCls();
			m_PWBaseDesc = m_PWBase;
			m_PWBaseInfo = m_PWBase;
			m_Source = src;
			m_UiTyp = typ;
			m_UiTypInfo = typinfo;
		}

		/// <summary>
		/// Caption storage hook: Caption reads through GetText and ActionSetCaption writes through
		/// SetText, so overriding one needs the matching override of the other, as wpfProgress does
		/// with its view model title.
		/// </summary>
		protected virtual void SetText(string text)
		{
			Title = text;
		}

		protected virtual string GetText()
		{
			return Title;
		}

		protected override void OnClosing(CancelEventArgs e)
		{
			((App)Application.Current).PWApp.PWPO.RemoveWindow(this);
			base.OnClosing(e);
		}

		public bool CancelUnload(IAsyncResult result)
		{
			// Returns false for every result passed in.
			return false;
		}

		public string Caption
		{
			get
			{
				return GetText();
			}
		}

		public string Id
		{
			get
			{
				return m_Id;
			}
		}

		public event EventHandler<QuaneVelEventBaseArgs> LoadedEvent;

		public QuaneVelEnumObjectTyp ObjectTyp
		{
			get
			{
				return QuaneVelEnumObjectTyp.Windows;
			}
		}

		/// <summary>
		/// The base window shows no progress: BeginProgress returns null, EndProgress does nothing
		/// and the token is CancellationToken.None, which never cancels; wpfProgress overrides all
		/// three.
		/// </summary>
		public virtual IAsyncResult BeginProgress(float progress, string statetext, AsyncCallback callback, object state)
		{
			return null;
		}

		public virtual void EndProgress(IAsyncResult asyncResult)
		{
		}

		public virtual CancellationToken ProgressCancellationToken
		{
			get
			{
				return CancellationToken.None;
			}
		}

		public event EventHandler<QuaneVelEventActionBaseArgs> SetCaptionEvent;

		/// <summary>
		/// Runs the caption change queued by BeginSetCaption. The state must be an
		/// ActionParameterResult1&lt;string&gt; whose AsyncResult is an AsyncResult&lt;bool&gt;,
		/// with Result1 holding the caption and InvokeId passed on to SetCaptionEvent.
		/// </summary>
		private void ActionSetCaption(object state)
		{
			try
			{
				PWDebug.TraceIn();
				bool result = false;
				ActionParameterResult1<string> actionParameterResult = state as ActionParameterResult1<string>;
				AsyncResult<bool> asyncResult = actionParameterResult.AsyncResult as AsyncResult<bool>;
				Exception exception = null;
				try
				{
					SetText(actionParameterResult.Result1);
					result = true;
				}
				catch (Exception ex)
				{
					exception = ex;
				}
				if (SetCaptionEvent != null)
				{
					SetCaptionEvent(this, new QuaneVelEventActionBaseArgs(actionParameterResult.InvokeId, result, exception));
				}
				// A caught SetText exception completes the async result with that exception
				// instead of a value.
				if (exception == null)
				{
					asyncResult.SetAsCompleted(result, false);
				}
				else
				{
					asyncResult.SetAsCompleted(exception, false);
				}
				PWDebug.TraceOut(null);
			}
			catch (Exception ex2)
			{
				// An exception from a SetCaptionEvent handler or from an unexpected state type
				// ends here, is only shown through PWDebug, and SetAsCompleted is skipped for it.
				PWDebug.ShowException(ex2);
			}
		}

		public IAsyncResult BeginSetCaption(string invokeid, string caption, AsyncCallback callback, object state)
		{
			// invokeid travels with the action and comes back in SetCaptionEvent, so a listener
			// can match the event to this call.
			return AsyncResultFactory.StartAction(new ActionParameterResult1<string>(new AsyncResult<bool>(callback, state), invokeid, caption), new WaitCallback(ActionSetCaption), ((App)Application.Current).PWApp.PWPO.GUIThreadInvoker);
		}

		public bool EndSetCaption(IAsyncResult asyncResult)
		{
			return AsyncResultFactory.EndActionBool(asyncResult);
		}

		public event EventHandler<QuaneVelEventActionBaseArgs> ShowEvent;

		protected virtual void ShowWindow()
		{
			// ShowDialog blocks until the window closes, so ActionShow completes its async result
			// only after the user has closed the window; the main window is then brought back to
			// the front.
			Owner = Application.Current.MainWindow;
			ShowDialog();
			PWUtil.WPF.Classes.General.clsWPFWindowHelper.BringWindowToFront(Application.Current.MainWindow);
		}

		/// <summary>
		/// Same completion pattern as ActionSetCaption, with ShowWindow as the work and ShowEvent
		/// as the notification.
		/// </summary>
		private void ActionShow(object state)
		{
			try
			{
				PWDebug.TraceIn();
				bool result = false;
				ActionParameter actionParameter = state as ActionParameter;
				AsyncResult<bool> asyncResult = actionParameter.AsyncResult as AsyncResult<bool>;
				Exception exception = null;
				try
				{
					ShowWindow();
					result = true;
				}
				catch (Exception ex)
				{
					exception = ex;
				}
				if (ShowEvent != null)
				{
					ShowEvent(this, new QuaneVelEventActionBaseArgs(actionParameter.InvokeId, result, exception));
				}
				if (exception == null)
				{
					asyncResult.SetAsCompleted(result, false);
				}
				else
				{
					asyncResult.SetAsCompleted(exception, false);
				}
				PWDebug.TraceOut(null);
			}
			catch (Exception ex2)
			{
				PWDebug.ShowException(ex2);
			}
		}

		public IAsyncResult BeginShow(string invokeid, AsyncCallback callback, object state)
		{
			return AsyncResultFactory.StartAction(new ActionParameter(new AsyncResult<bool>(callback, state), invokeid), new WaitCallback(ActionShow), ((App)Application.Current).PWApp.PWPO.GUIThreadInvoker);
		}

		public bool EndShow(IAsyncResult asyncResult)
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

		public event EventHandler<QuaneVelEventCancelBaseArgs> UnloadValidEvent;

		public event EventHandler<QuaneVelEventActionBaseArgs> UnloadEvent;

		private void ActionUnload(object state)
		{
			try
			{
				PWDebug.TraceIn();
				// result becomes true only after a successful Close. A veto or failure leaves it
				// false and stores an exception.
				bool result = false;
				ActionParameter actionParameter = state as ActionParameter;
				AsyncResult<bool> asyncResult = actionParameter.AsyncResult as AsyncResult<bool>;
				Exception exception = null;
				try
				{
					// Every UnloadValidEvent handler receives this same args object, which carries
					// the invoke id of the request.
					QuaneVelEventCancelBaseArgs QuaneVelEventCancelBaseArgs = new QuaneVelEventCancelBaseArgs(actionParameter.InvokeId);
					if (UnloadValidEvent != null)
					{
						UnloadValidEvent(this, QuaneVelEventCancelBaseArgs);
					}
					// Any UnloadValidEvent handler can veto the unload. The caller then gets a
					// QuaneVelExceptionValidCancel from EndUnload, and the window stays open.
					if (QuaneVelEventCancelBaseArgs.Cancel)
					{
						exception = new QuaneVelExceptionValidCancel();
					}
					else
					{
						// Close runs the OnClosing override, which unregisters the window from
						// PWPO.
						Close();
						result = true;
					}
				}
				catch (Exception ex)
				{
					exception = ex;
				}
				if (UnloadEvent != null)
				{
					UnloadEvent(this, new QuaneVelEventActionBaseArgs(actionParameter.InvokeId, result, exception));
				}
				if (exception == null)
				{
					asyncResult.SetAsCompleted(result, false);
				}
				else
				{
					asyncResult.SetAsCompleted(exception, false);
				}
				PWDebug.TraceOut(null);
			}
			catch (Exception ex2)
			{
				PWDebug.ShowException(ex2);
			}
		}

		public IAsyncResult BeginUnload(string invokeid, bool verbose, AsyncCallback callback, object state)
		{
			// Queues ActionUnload with the given invoke id through the GUI thread invoker, the
			// same way as the shorter overload.
			return AsyncResultFactory.StartAction(new ActionParameter(new AsyncResult<bool>(callback, state), invokeid), new WaitCallback(ActionUnload), ((App)Application.Current).PWApp.PWPO.GUIThreadInvoker);
		}

		public IAsyncResult BeginUnload(string invokeid, AsyncCallback callback, object state)
		{
			return AsyncResultFactory.StartAction(new ActionParameter(new AsyncResult<bool>(callback, state), invokeid), new WaitCallback(ActionUnload), ((App)Application.Current).PWApp.PWPO.GUIThreadInvoker);
		}

		public bool EndUnload(IAsyncResult asyncResult)
		{
			return AsyncResultFactory.EndActionBool(asyncResult);
		}

		public string Version
		{
			get
			{
				return m_PWBaseDesc.Version;
			}
		}

		public virtual QuaneVelEnumWindowTyp WindowTyp
		{
			get
			{
				// Default unless a subclass overrides it; wpfProgress reports Progress.
				return QuaneVelEnumWindowTyp.Default;
			}
		}

		public string Company
		{
			get
			{
				return m_PWBaseInfo.Company;
			}
		}

		public Icon CompanyIcon
		{
			get
			{
				return m_PWBaseInfo.CompanyIcon;
			}
		}

		public string Description
		{
			get
			{
				return "QuaneVel Window";
			}
		}

		public Icon Icon
		{
			get
			{
				return m_PWBaseInfo.Icon;
			}
		}
	}
}
