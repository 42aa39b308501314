namespace JALREFEN.EventArgs
{
	using System;
	using System.ComponentModel;
	using System.Threading;

	using JALREFEN.Classes;
	using JALREFEN.Enumerations;
	using JALREFEN.Interfaces;

	#region QuaneVelEventBaseArgs
	/// <summary>
	/// Common base for the non-cancelable event arguments; it adds nothing to EventArgs.
	/// </summary>
	public class QuaneVelEventBaseArgs : EventArgs
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelEventBaseArgs"/> class.
		/// </summary>
		public QuaneVelEventBaseArgs()
		{
		}

	} // QuaneVelEventBaseArgs class
	#endregion QuaneVelEventBaseArgs

	#region QuaneVelEventSetExternalProgressWindowArgs
	/// <summary>
	/// Request for an external progress window. The handler supplies ProgressWindow and sets
	/// Handled; the callback is carried for the window-loaded notification.
	/// </summary>
	public class QuaneVelEventSetExternalProgressWindowArgs : QuaneVelEventBaseArgs
	{
		/// <summary>
		/// QuaneVelEventSetExternalProgressWindowArgs unique invoke id.
		/// </summary>
		protected String m_InvokeId = "";

		/// <summary>
		/// QuaneVelEventSetExternalProgressWindowArgs source.
		/// </summary>
		protected IQuaneVelDescriptor m_Source = null;

		/// <summary>
		/// QuaneVelEventSetExternalProgressWindowArgs title.
		/// </summary>
		protected String m_Title = "";

		/// <summary>
		/// QuaneVelEventSetExternalProgressWindowArgs windowloaded callback.
		/// </summary>
		protected EventHandler<QuaneVelEventWindowArgs> m_WindowloadedCallback = null;

		/// <summary>
		/// QuaneVelEventSetExternalProgressWindowArgs handled.
		/// </summary>
		protected Boolean m_Handled = false;

		/// <summary>
		/// QuaneVelEventSetExternalProgressWindowArgs window.
		/// </summary>
		protected IQuaneVelWindow m_ProgressWindow = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventSetExternalProgressWindowArgs"/> class.
		/// </summary>
		public QuaneVelEventSetExternalProgressWindowArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventSetExternalProgressWindowArgs"/> class.
		/// </summary>
		/// <param name="invokeid">              invokeid</param>
		/// <param name="source">                source</param>
		/// <param name="title">                 title</param>
		/// <param name="windowloadedcallback"> windowloadedcallback</param>
		public QuaneVelEventSetExternalProgressWindowArgs(String invokeid, IQuaneVelDescriptor source, String title, EventHandler<QuaneVelEventWindowArgs> windowloadedcallback)
		{
			// store arguments
			this.m_InvokeId = invokeid;
			this.m_Source = source;
            // The callback is stored only; nothing in this class invokes it.
            this.m_Title = title;
            this.m_WindowloadedCallback = windowloadedcallback;
        }

		/// <summary>
		/// Gets invokeId.
		/// </summary>
		/// <value>
		/// The invokeId.
		/// </value>
		public String InvokeId
		{
			get
			{
				return this.m_InvokeId;
			}
		}

		/// <summary>
		/// Gets source.
		/// </summary>
		/// <value>
		/// The source.
		/// </value>
		public IQuaneVelDescriptor Source
		{
			get
			{
				return this.m_Source;
			}
		}

		/// <summary>
		/// Gets title.
		/// </summary>
		/// <value>
		/// The title.
		/// </value>
		public String Title
		{
			get
			{
				return this.m_Title;
			}
		}

		/// <summary>
		/// Gets windowloadedcallback.
		/// </summary>
		/// <value>
		/// The windowloadedcallback.
		/// </value>
		public EventHandler<QuaneVelEventWindowArgs> WindowloadedCallback
		{
			get
			{
				return this.m_WindowloadedCallback;
			}
		}

		/// <summary>
		/// Gets or sets progressWindow.
		/// </summary>
		/// <value>
		/// The progressWindow.
		/// </value>
		public IQuaneVelWindow ProgressWindow
		{
			get
			{
				return this.m_ProgressWindow;
			}
			// Settable so that the handler can return the window it created through the event
			// arguments.
			set
			{
				this.m_ProgressWindow = value;
			}
		}

		/// <summary>
		/// Gets or sets handled.
		/// </summary>
		/// <value>
		/// true if handled, false if not.
		/// </value>
		public Boolean Handled
		{
			get
			{
				return this.m_Handled;
			}
			// Stays false unless a handler sets it, so the raiser can tell whether any handler
			// took over.
			set
			{
				this.m_Handled = value;
			}
		}
	} // QuaneVelEventSetExternalProgressWindowArgs Class
	#endregion QuaneVelEventSetExternalProgressWindowArgs

	#region QuaneVelEventSetExternalControlArgs
	/// <summary>
	/// Hands a control from a source to the host; Handled reports whether a handler accepted it.
	/// </summary>
	public class QuaneVelEventSetExternalControlArgs : QuaneVelEventBaseArgs
	{
		/// <summary>
		/// QuaneVelEventSetExternalControlArgs source.
		/// </summary>
		protected IQuaneVelDescriptor m_Source = null;

		/// <summary>
		/// QuaneVelEventSetExternalControlArgs quanevelcontrol.
		/// </summary>
		protected IQuaneVelControl m_QuaneVelControl = null;

		/// <summary>
		/// QuaneVelEventSetExternalControlArgs handled.
		/// </summary>
		protected Boolean m_Handled = false;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventSetExternalControlArgs"/> class.
		/// </summary>
		public QuaneVelEventSetExternalControlArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventSetExternalControlArgs"/> class.
		/// </summary>
		/// <param name="source">                   source</param>
		/// <param name="quanevelcontrol">          quanevelcontrol</param>
		public QuaneVelEventSetExternalControlArgs(IQuaneVelDescriptor source, IQuaneVelControl quanevelcontrol)
		{
			// store arguments
			this.m_Source = source;
			this.m_QuaneVelControl = quanevelcontrol;
		}

		/// <summary>
		/// Gets source.
		/// </summary>
		/// <value>
		/// The source.
		/// </value>
		public IQuaneVelDescriptor Source
		{
			get
			{
				return this.m_Source;
			}
		}

		/// <summary>
		/// Gets the QuaneVel Control.
		/// </summary>
		/// <value>
		/// The QuaneVelControl.
		/// </value>
		public IQuaneVelControl QuaneVelControl
		{
			get
			{
				return this.m_QuaneVelControl;
			}
		}

		/// <summary>
		/// Gets or sets handled.
		/// </summary>
		/// <value>
		/// true if handled, false if not.
		/// </value>
		public Boolean Handled
		{
			get
			{
				return this.m_Handled;
			}
			set
			{
				this.m_Handled = value;
			}
		}
	} // QuaneVelEventSetExternalControlArgs Class
	#endregion QuaneVelEventSetExternalControlArgs

	#region QuaneVelEventActionBaseArgs
	/// <summary>
	/// Base for completion events of asynchronous actions. InvokeId links the result to its
	/// request, and Exception is expected to hold the failure when Success is false.
	/// </summary>
	public class QuaneVelEventActionBaseArgs : QuaneVelEventBaseArgs
	{
		/// <summary>
		/// QuaneVelEventActionBaseArgs unique invoke id.
		/// </summary>
		protected String m_InvokeId = "";

		/// <summary>
		/// QuaneVelEventActionBaseArgs success.
		/// </summary>
		protected Boolean m_Success;

		/// <summary>
		/// QuaneVelEventActionBaseArgs exception.
		/// </summary>
		protected Exception m_Exception = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionBaseArgs"/> class.
		/// </summary>
		public QuaneVelEventActionBaseArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionBaseArgs"/> class.
		/// </summary>
		/// <param name="invokeid">  invokeid</param>
		/// <param name="success">   flag</param>
		/// <param name="exception"> exception</param>
		public QuaneVelEventActionBaseArgs(String invokeid, Boolean success, Exception exception)
		{
			// store arguments
			this.m_InvokeId = invokeid;
			// Success and exception are stored independently; no consistency between them is
			// enforced.
			this.m_Success = success;
			this.m_Exception = exception;
		}

		/// <summary>
		/// Gets invokeId.
		/// </summary>
		/// <value>
		/// The invokeId.
		/// </value>
		public String InvokeId
		{
			get
			{
				return this.m_InvokeId;
			}
		}

		/// <summary>
		/// Gets success.
		/// </summary>
		/// <value>
		/// true if success, false if not.
		/// </value>
		public Boolean Success
		{
			get
			{
				return this.m_Success;
			}
		}

		/// <summary>
		/// Gets exception.
		/// </summary>
		/// <value>
		/// The exception.
		/// </value>
		public Exception Exception
		{
			get
			{
				return this.m_Exception;
			}
		}
	} // class QuaneVelEventActionBaseArgs
	#endregion QuaneVelEventActionBaseArgs
	#region QuaneVelEventProgressArgs
	/// <summary>
	/// Progress report. Chains to the parameterless base, so InvokeId is empty, Success is false
	/// and Exception is null.
	/// </summary>
	public class QuaneVelEventProgressArgs : QuaneVelEventActionBaseArgs
	{
		/// <summary>
		/// QuaneVelEventProgressArgs progress.
		/// </summary>
		protected Single m_Progress;

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelEventProgressArgs"/> class.
		/// </summary>
		/// <param name="progress"> progress</param>
		public QuaneVelEventProgressArgs(Single progress)
		{
			// store arguments
			this.m_Progress = progress;
		}

		/// <summary>
		/// Gets progress.
		/// </summary>
		/// <value>
		/// The progress.
		/// </value>
		public Single Progress
		{
			get
			{
				return this.m_Progress;
			}
		}
	} // QuaneVelEventProgressArgs Class
	#endregion QuaneVelEventProgressArgs

	#region QuaneVelEventActionClipboardNodeArgs
	/// <summary>
	/// Result of a clipboard action, carrying the affected clipboard node.
	/// </summary>
	public class QuaneVelEventActionClipboardNodeArgs : QuaneVelEventActionBaseArgs
	{
		/// <summary>
		/// QuaneVelEventActionClipboardNodeArgs clipboardnode.
		/// </summary>
		protected IQuaneVelClipboardNode m_ClipboardNode = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionClipboardNodeArgs"/> class.
		/// </summary>
		/// <param name="invokeid">      invokeid</param>
		/// <param name="success">       success</param>
		/// <param name="exception">     exception</param>
		/// <param name="clipboardnode"> clipboardnode</param>
		public QuaneVelEventActionClipboardNodeArgs(String invokeid, Boolean success, Exception exception, IQuaneVelClipboardNode clipboardnode) :
			base(invokeid, success, exception)
		{
			// store arguments
			this.m_ClipboardNode = clipboardnode;
		}

		/// <summary>
		/// Gets the clipboard node.
		/// </summary>
		/// <value>
		/// The clipboard node.
		/// </value>
		public IQuaneVelClipboardNode ClipboardNode
		{
			get
			{
				return this.m_ClipboardNode;
			}
		}
	} // class QuaneVelEventActionClipboardNodeArgs
	#endregion QuaneVelEventActionClipboardNodeArgs
	#region QuaneVelEventActionDiagnosisUpdateArgs
	/// <summary>
	/// Diagnosis-update request or result. MinCycleTime applies when CyclicUpdate is true; its unit
	/// is not fixed here.
	/// </summary>
	public class QuaneVelEventActionDiagnosisUpdateArgs : QuaneVelEventActionBaseArgs
	{
		/// <summary>
		/// QuaneVelEventActionDiagnosisUpdateArgs nodes.
		/// </summary>
		protected System.Collections.ObjectModel.ReadOnlyCollection<IQuaneVelProjectNode> m_Nodes;

		/// <summary>
		/// QuaneVelEventActionDiagnosisUpdateArgs cyclicUpdate.
		/// </summary>
		protected Boolean m_CyclicUpdate;

		/// <summary>
		/// QuaneVelEventActionDiagnosisUpdateArgs minCycleTime.
		/// </summary>
		protected Int32 m_MinCycleTime;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionDiagnosisUpdateArgs"/> class.
		/// </summary>
		public QuaneVelEventActionDiagnosisUpdateArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionDiagnosisUpdateArgs"/> class.
		/// </summary>
		/// <param name="invokeid">      invokeid</param>
		/// <param name="success">       success</param>
		/// <param name="exception">     exception</param>
		/// <param name="nodes">         nodes</param>
		/// <param name="cyclicUpdate">  cyclicUpdate</param>
		/// <param name="minCycleTime">  minCycleTime</param>
		public QuaneVelEventActionDiagnosisUpdateArgs(String invokeid, Boolean success, Exception exception, System.Collections.ObjectModel.ReadOnlyCollection<IQuaneVelProjectNode> nodes, Boolean cyclicUpdate, Int32 minCycleTime) :
			base(invokeid, success, exception)
		{
			// store arguments
			this.m_Nodes = nodes;
			// The read-only wrapper stops handlers from changing the list, but it still reflects
			// changes made to the underlying list.
			this.m_CyclicUpdate = cyclicUpdate;
			this.m_MinCycleTime = minCycleTime;
		}

		/// <summary>
		/// Gets nodes.
		/// </summary>
		/// <value>
		/// The nodes.
		/// </value>
		public System.Collections.ObjectModel.ReadOnlyCollection<IQuaneVelProjectNode> Nodes
		{
			get
			{
				return this.m_Nodes;
			}
		}

		/// <summary>
		/// Gets cyclicUpdate.
		/// </summary>
		/// <value>
		/// The cyclicUpdate.
		/// </value>
		public Boolean CyclicUpdate
		{
			get
			{
				return this.m_CyclicUpdate;
			}
		}

		/// <summary>
		/// Gets minCycleTime.
		/// </summary>
		/// <value>
		/// The minCycleTime.
		/// </value>
		public Int32 MinCycleTime
		{
			get
			{
				return this.m_MinCycleTime;
			}
		}
	} // class QuaneVelEventActionDiagnosisUpdateArgs
	#endregion QuaneVelEventActionDiagnosisUpdateArgs

	#region QuaneVelEventActionMoveProjectNodeArgs
	/// <summary>
	/// Result of moving a project node, with the parents before and after the move.
	/// </summary>
	public class QuaneVelEventActionMoveProjectNodeArgs : QuaneVelEventActionBaseArgs
	{
		/// <summary>
		/// QuaneVelEventActionMoveProjectNodeArgs projectnode.
		/// </summary>
		protected IQuaneVelProjectNode m_ProjectNode = null;

		/// <summary>
		/// QuaneVelEventActionMoveProjectNodeArgs oldparentnode
		/// </summary>
		protected IQuaneVelProjectNode m_OldParentNode = null;

		/// <summary>
		/// QuaneVelEventActionMoveProjectNodeArgs newparentnode.
		/// </summary>
		protected IQuaneVelProjectNode m_NewParentNode = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionMoveProjectNodeArgs"/> class.
		/// </summary>
		/// <param name="invokeid">    invokeid</param>
		/// <param name="success">     success</param>
		/// <param name="exception">   exception</param>
		/// <param name="projectnode"> projectnode</param>
		/// <param name="oldparent">   oldparent</param>
		/// <param name="newparent">   newparent</param>
		public QuaneVelEventActionMoveProjectNodeArgs(String invokeid, Boolean success, Exception exception, IQuaneVelProjectNode projectnode, IQuaneVelProjectNode oldparent, IQuaneVelProjectNode newparent) :
			base(invokeid, success, exception)
		{
			// store arguments
			this.m_ProjectNode = projectnode;
			this.m_OldParentNode = oldparent;
			this.m_NewParentNode = newparent;
		}

		/// <summary>
		/// Gets projectnode.
		/// </summary>
		/// <value>
		/// The projectnode.
		/// </value>
		public IQuaneVelProjectNode ProjectNode
		{
			get
			{
				return this.m_ProjectNode;
			}
		}

		/// <summary>
		/// Gets oldParentNode.
		/// </summary>
		/// <value>
		/// The oldParentNode.
		/// </value>
		public IQuaneVelProjectNode OldParentNode
		{
			get
			{
				return this.m_OldParentNode;
			}
		}

		/// <summary>
		/// Gets newParentNode.
		/// </summary>
		/// <value>
		/// The newParentNode.
		/// </value>
		public IQuaneVelProjectNode NewParentNode
		{
			get
			{
				return this.m_NewParentNode;
			}
		}
	} // class QuaneVelEventActionMoveProjectNodeArgs
	#endregion QuaneVelEventActionMoveProjectNodeArgs

	#region QuaneVelEventCancelBaseArgs
	/// <summary>
	/// Base for cancelable events that can be vetoed. Setting Cancel from CancelEventArgs rejects
	/// the operation. It is disposable so subclasses can drop their node references.
	/// </summary>
	public class QuaneVelEventCancelBaseArgs : CancelEventArgs, IDisposable
	{
		/// <summary>
		/// Disposed flag.
		/// </summary>
		private Int32 m_Disposed = 0;

		/// <summary>
		/// QuaneVelEventCancelBaseArgs unique invoke id.
		/// </summary>
		protected String m_InvokeId = "";

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventCancelBaseArgs"/> class.
		/// </summary>
		public QuaneVelEventCancelBaseArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventCancelBaseArgs"/> class.
		/// </summary>
		/// <param name="invokeid"> invokeid</param>
		public QuaneVelEventCancelBaseArgs(String invokeid)
		{
			// store arguments
			this.m_InvokeId = invokeid;
		}

		/// <summary>
		/// Finalizes an instance of the <see cref="QuaneVelEventCancelBaseArgs"/> class.
		/// </summary>
		~QuaneVelEventCancelBaseArgs()
		{
			// Reached only if Dispose was never called.
			this.Dispose(false);
		}

		/// <summary>
		/// Performs application-defined tasks associated with freeing, releasing, or
		/// resetting unmanaged resources.
		/// </summary>
		public void Dispose()
		{
			// The flag is swapped atomically, so overrides run their cleanup at most once.
			if (Interlocked.Exchange(ref this.m_Disposed, 1) == 0)
			{
				if (this.Dispose(true))
				{
					GC.SuppressFinalize(this);
				}
			}
		}

		/// <summary>
		/// Disposes the object.
		/// </summary>
		/// <param name="disposing">
		/// Flags whether called from the Dispose method or not.
		/// </param>
		/// <returns>flag</returns>
		protected virtual Boolean Dispose(Boolean disposing)
		{
			// Returning true lets the public Dispose suppress finalization.
			return true;
		}

		/// <summary>
		/// Gets disposed.
		/// </summary>
		/// <value>true if disposed, false if not.</value>
		public Boolean Disposed
		{
			get
			{
				return this.m_Disposed != 0;
			}
		}

		/// <summary>
		/// Gets invokeId.
		/// </summary>
		/// <value>
		/// The invokeId.
		/// </value>
		public String InvokeId
		{
			get
			{
				return this.m_InvokeId;
			}
		}
	} // class QuaneVelEventCancelBaseArgs
	#endregion QuaneVelEventCancelBaseArgs
	#region QuaneVelEventCancelProjectNodeArgs
	/// <summary>
	/// Cancelable notice about a single project node.
	/// </summary>
	public class QuaneVelEventCancelProjectNodeArgs : QuaneVelEventCancelBaseArgs
	{
		/// <summary>
		/// QuaneVelEventCancelProjectNodeArgs projectnode.
		/// </summary>
		protected IQuaneVelProjectNode m_ProjectNode = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventCancelProjectNodeArgs"/> class.
		/// </summary>
		public QuaneVelEventCancelProjectNodeArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventCancelProjectNodeArgs"/> class.
		/// </summary>
		/// <param name="invokeid">    invokeid</param>
		/// <param name="projectnode"> projectnode</param>
		public QuaneVelEventCancelProjectNodeArgs(String invokeid, IQuaneVelProjectNode projectnode) : base(invokeid)
		{
			// store arguments
			this.m_ProjectNode = projectnode;
		}

		/// <summary>
		/// Disposes the object.
		/// </summary>
		/// <param name="disposing">
		/// Flags whether called from the Dispose method or not.
		/// </param>
		/// <returns>flag</returns>
		protected override Boolean Dispose(Boolean disposing)
		{
			// The field is cleared before the base runs, so ProjectNode is null after disposal.
			this.m_ProjectNode = null;
			return base.Dispose(disposing);
		}

		/// <summary>
		/// Gets projectnode.
		/// </summary>
		/// <value>
		/// The projectnode.
		/// </value>
		public IQuaneVelProjectNode ProjectNode
		{
			get
			{
				return this.m_ProjectNode;
			}
		}
	} // QuaneVelEventCancelProjectNodeArgs Class
	#endregion QuaneVelEventCancelProjectNodeArgs

	#region QuaneVelEventSingleInstanceReloadedArgs
	/// <summary>
	/// Carries the command line passed when an already running single instance is started again.
	/// </summary>
	public class QuaneVelEventSingleInstanceReloadedArgs : QuaneVelEventBaseArgs
	{
		/// <summary>
		/// QuaneVelEventSingleInstanceReloadedArgs cmdline.
		/// </summary>
		protected String m_Cmdline = "";

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventSingleInstanceReloadedArgs"/> class.
		/// </summary>
		public QuaneVelEventSingleInstanceReloadedArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventSingleInstanceReloadedArgs"/> class.
		/// </summary>
		/// <param name="cmdline"> cmdline</param>
		public QuaneVelEventSingleInstanceReloadedArgs(String cmdline)
		{
			// store arguments
			this.m_Cmdline = cmdline;
		}

		/// <summary>
		/// Gets cmdLine.
		/// </summary>
		/// <value>
		/// The cmdLine.
		/// </value>
		public String CmdLine
		{
			get
			{
				return this.m_Cmdline;
			}
		}
	} // QuaneVelEventSingleInstanceReloadedArgs Class
	#endregion QuaneVelEventSingleInstanceReloadedArgs


	#region QuaneVelEventAddProjectNodeToClipboardValidArgs
	/// <summary>
	/// Asks handlers whether a project node may be added to the clipboard; setting Cancel refuses
	/// it.
	/// </summary>
	public class QuaneVelEventAddProjectNodeToClipboardValidArgs : QuaneVelEventCancelBaseArgs
	{
		/// <summary>
		/// QuaneVelEventAddProjectNodeToClipboardValidArgs projnode.
		/// </summary>
		protected IQuaneVelProjectNode m_ProjNode = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventAddProjectNodeToClipboardValidArgs"/> class.
		/// </summary>
		public QuaneVelEventAddProjectNodeToClipboardValidArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventAddProjectNodeToClipboardValidArgs"/> class.
		/// </summary>
		/// <param name="invokeid">    invokeid</param>
		/// <param name="projnode"> projnode</param>
		public QuaneVelEventAddProjectNodeToClipboardValidArgs(String invokeid, IQuaneVelProjectNode projnode) : base(invokeid)
		{
			// store arguments
			this.m_ProjNode = projnode;
		}

		/// <summary>
		/// Disposes the object.
		/// </summary>
		/// <param name="disposing">
		/// Flags whether called from the Dispose method or not.
		/// </param>
		/// <returns>flag</returns>
		protected override Boolean Dispose(Boolean disposing)
		{
			// Drops the node reference before the base marks the object as disposed.
			this.m_ProjNode = null;
			return base.Dispose(disposing);
		}

		/// <summary>
		/// Gets projnode.
		/// </summary>
		/// <value>
		/// The projnode.
		/// </value>
		public IQuaneVelProjectNode ProjNode
		{
			get
			{
				return this.m_ProjNode;
			}
		}
	} // QuaneVelEventAddProjectNodeToClipboardValidArgs Class
	#endregion QuaneVelEventAddProjectNodeToClipboardValidArgs


	#region QuaneVelEventProjectNodeArgs
	/// <summary>
	/// Plain notice about one project node, neither cancelable nor disposable.
	/// </summary>
	public class QuaneVelEventProjectNodeArgs : QuaneVelEventBaseArgs
	{
		/// <summary>
		/// QuaneVelEventProjectNodeArgs projectnode.
		/// </summary>
		protected IQuaneVelProjectNode m_ProjectNode = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventProjectNodeArgs"/> class.
		/// </summary>
		/// <param name="projectnode"> projectnode</param>
		public QuaneVelEventProjectNodeArgs(IQuaneVelProjectNode projectnode)
		{
			// store arguments
			this.m_ProjectNode = projectnode;
		}

		/// <summary>
		/// Gets projectnode.
		/// </summary>
		/// <value>
		/// The projectnode.
		/// </value>
		public IQuaneVelProjectNode ProjectNode
		{
			get
			{
				return this.m_ProjectNode;
			}
		}
	} // QuaneVelEventProjectNodeArgs Class
	#endregion QuaneVelEventProjectNodeArgs


	#region QuaneVelEventActionUpdateCyleFinishArgs
	/// <summary>
	/// End of an update cycle. It reports the cycle time actually needed next to the initial one,
	/// so the two can be compared.
	/// </summary>
	public class QuaneVelEventActionUpdateCyleFinishArgs : QuaneVelEventActionBaseArgs
	{
		/// <summary>
		/// QuaneVelEventActionUpdateCyleFinishArgs nodes.
		/// </summary>
		protected System.Collections.ObjectModel.ReadOnlyCollection<IQuaneVelProjectNode> m_Nodes;

		/// <summary>
		/// QuaneVelEventActionUpdateCyleFinishArgs cycleTimeReallyRequired.
		/// </summary>
		protected Int32 m_CycleTimeReallyRequired;

		/// <summary>
		/// QuaneVelEventActionUpdateCyleFinishArgs cycleTimeInitial.
		/// </summary>
		protected Int32 m_InitialCycleTime;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionUpdateCyleFinishArgs"/> class.
		/// </summary>
		public QuaneVelEventActionUpdateCyleFinishArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionUpdateCyleFinishArgs"/> class.
		/// </summary>
		/// <param name="invokeid">                  invokeid</param>
		/// <param name="success">                   success</param>
		/// <param name="exception">                 exception</param>
		/// <param name="nodes">                     nodes</param>
		/// <param name="cycletimereallyrequired">   cycletimereallyrequired</param>
		/// <param name="initialCycleTime">          initialCycleTime</param>
		public QuaneVelEventActionUpdateCyleFinishArgs(String invokeid, Boolean success, Exception exception, System.Collections.ObjectModel.ReadOnlyCollection<IQuaneVelProjectNode> nodes, Int32 cycletimereallyrequired, Int32 initialCycleTime) :
			base(invokeid, success, exception)
		{
			// store arguments
			this.m_Nodes = nodes;
			// The constructor takes the required time before the initial time; the assignment
			// order here has no effect.
			this.m_InitialCycleTime = initialCycleTime;
			this.m_CycleTimeReallyRequired = cycletimereallyrequired;
		}

		/// <summary>
		/// Gets nodes.
		/// </summary>
		/// <value>
		/// The nodes.
		/// </value>
		public System.Collections.ObjectModel.ReadOnlyCollection<IQuaneVelProjectNode> Nodes
		{
			get
			{
				return this.m_Nodes;
			}
		}

		/// <summary>
		/// Gets cycleTimeReallyRequired.
		/// </summary>
		/// <value>
		/// The cycleTimeReallyRequired.
		/// </value>
		public Int32 CycleTimeReallyRequired
		{
			get
			{
				return this.m_CycleTimeReallyRequired;
			}
		}

		/// <summary>
		/// Gets cycleTimeInitial.
		/// </summary>
		/// <value>
		/// The cycleTimeInitial.
		/// </value>
		public Int32 InitialCycleTime
		{
			get
			{
				return this.m_InitialCycleTime;
			}
		}
	} // QuaneVelEventActionUpdateCyleFinishArgs Class
	#endregion QuaneVelEventActionUpdateCyleFinishArgs

	#region QuaneVelEventDiagnosisDataItemArgs
	/// <summary>
	/// Carries one diagnosis item. The item is disposable, and this class never disposes it.
	/// </summary>
	public class QuaneVelEventDiagnosisDataItemArgs : QuaneVelEventBaseArgs
	{
		/// <summary>
		/// QuaneVelEventDiagnosisDataItemArgs dataitem.
		/// </summary>
		protected QuaneVelDiagnosisDataItem m_DataItem;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventDiagnosisDataItemArgs"/> class.
		/// </summary>
		public QuaneVelEventDiagnosisDataItemArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventDiagnosisDataItemArgs"/> class.
		/// </summary>
		/// <param name="dataitem"> dataitem</param>
		public QuaneVelEventDiagnosisDataItemArgs(QuaneVelDiagnosisDataItem dataitem)
		{
			// store arguments
			this.m_DataItem = dataitem;
		}

		/// <summary>
		/// Gets dataItem.
		/// </summary>
		/// <value>
		/// The dataItem.
		/// </value>
		public QuaneVelDiagnosisDataItem DataItem
		{
			get
			{
				return this.m_DataItem;
			}
		}
	} // QuaneVelEventDiagnosisDataItemArgs Class
	#endregion QuaneVelEventDiagnosisDataItemArgs

	#region QuaneVelEventWindowArgs
	/// <summary>
	/// Notice about a window; InvokeId matches it to the request, such as a progress-window
	/// request.
	/// </summary>
	public class QuaneVelEventWindowArgs : QuaneVelEventBaseArgs
	{
		/// <summary>
		/// QuaneVelEventWindowArgs unique invoke id.
		/// </summary>
		protected String m_InvokeId = "";

		/// <summary>
		/// QuaneVelEventWindowArgs window.
		/// </summary>
		protected IQuaneVelWindow m_Window = null;

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelEventWindowArgs"/> class.
		/// </summary>
		public QuaneVelEventWindowArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelEventWindowArgs"/> class.
		/// </summary>
		/// <param name="invokeid">  invokeid</param>
		/// <param name="window"> window</param>
		public QuaneVelEventWindowArgs(String invokeid, IQuaneVelWindow window)
		{
			// store arguments
			this.m_InvokeId = invokeid;
			this.m_Window = window;
		}

		/// <summary>
		/// Gets invokeId.
		/// </summary>
		/// <value>
		/// The invokeId.
		/// </value>
		public String InvokeId
		{
			get
			{
				return this.m_InvokeId;
			}
		}

		/// <summary>
		/// Gets window.
		/// </summary>
		/// <value>
		/// The window.
		/// </value>
		public IQuaneVelWindow Window
		{
			get
			{
				return this.m_Window;
			}
		}
	} // QuaneVelEventWindowArgs Class
	#endregion QuaneVelEventWindowArgs


	#region QuaneVelEventProgramParameterValidArgs
	/// <summary>
	/// Asks handlers to validate a program parameter; setting Cancel rejects it.
	/// </summary>
	public class QuaneVelEventProgramParameterValidArgs : QuaneVelEventCancelBaseArgs
	{
		/// <summary>
		/// QuaneVelEventProgramParameterValidArgs programParameter.
		/// </summary>
		protected String m_ProgramParameter;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventProgramParameterValidArgs"/> class.
		/// </summary>
		public QuaneVelEventProgramParameterValidArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventProgramParameterValidArgs"/> class.
		/// </summary>
		/// <param name="invokeid">         invokeid</param>
		/// <param name="programparameter"> programParameter</param>
		public QuaneVelEventProgramParameterValidArgs(String invokeid, String programparameter) : base(invokeid)
		{
			// store arguments
			this.m_ProgramParameter = programparameter;
		}

		/// <summary>
		/// Disposes the object.
		/// </summary>
		/// <param name="disposing">
		/// Flags whether called from the Dispose method or not.
		/// </param>
		/// <returns>flag</returns>
		protected override Boolean Dispose(Boolean disposing)
		{
			// After disposal ProgramParameter returns null.
			this.m_ProgramParameter = null;
			return base.Dispose(disposing);
		}

		/// <summary>
		/// Gets programParameter.
		/// </summary>
		/// <value>
		/// The programParameter.
		/// </value>
		public String ProgramParameter
		{
			get
			{
				return this.m_ProgramParameter;
			}
		}

	} // QuaneVelEventProgramParameterValidArgs Class
	#endregion QuaneVelEventProgramParameterValidArgs

	#region QuaneVelEventActionProgramParameterArgs
	/// <summary>
	/// Result of an action that processed a program parameter.
	/// </summary>
	public class QuaneVelEventActionProgramParameterArgs : QuaneVelEventActionBaseArgs
	{
		/// <summary>
		/// QuaneVelEventActionProgramParameterArgs programParameter.
		/// </summary>
		protected String m_ProgramParameter;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionProgramParameterArgs"/> class.
		/// </summary>
		public QuaneVelEventActionProgramParameterArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionProgramParameterArgs"/> class.
		/// </summary>
		/// <param name="invokeid">         invokeid</param>
		/// <param name="success">          success</param>
		/// <param name="exception">        exception</param>
		/// <param name="programparameter"> programParameter</param>
		public QuaneVelEventActionProgramParameterArgs(String invokeid, Boolean success, Exception exception, String programparameter) :
			base(invokeid, success, exception)
		{
			// store arguments
			this.m_ProgramParameter = programparameter;
		}

		/// <summary>
		/// Gets programParameter.
		/// </summary>
		/// <value>
		/// The programParameter.
		/// </value>
		public String ProgramParameter
		{
			get
			{
				return this.m_ProgramParameter;
			}
		}
	} // QuaneVelEventActionProgramParameterArgs Class
	#endregion QuaneVelEventActionProgramParameterArgs

	#region QuaneVelEventLogDescriptorArgs
	/// <summary>
	/// Carries a log entry. The entry is disposable, and this class does not dispose it.
	/// </summary>
	public class QuaneVelEventLogDescriptorArgs : QuaneVelEventBaseArgs
	{
		/// <summary>
		/// QuaneVelEventLogDescriptorArgs log.
		/// </summary>
		protected QuaneVelLogDescriptor m_Log = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventLogDescriptorArgs"/> class.
		/// </summary>
		public QuaneVelEventLogDescriptorArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventLogDescriptorArgs"/> class.
		/// </summary>
		/// <param name="log"> log</param>
		public QuaneVelEventLogDescriptorArgs(QuaneVelLogDescriptor log)
		{
			// store arguments
			this.m_Log = log;
		}

		/// <summary>
		/// Gets log.
		/// </summary>
		/// <value>
		/// The log.
		/// </value>
		public QuaneVelLogDescriptor Log
		{
			get
			{
				return this.m_Log;
			}
		}
	} // QuaneVelEventLogDescriptorArgs Class
	#endregion QuaneVelEventLogDescriptorArgs

	#region QuaneVelEventActionLogDescriptorArgs
	/// <summary>
	/// Result of an action on a log entry.
	/// </summary>
	public class QuaneVelEventActionLogDescriptorArgs : QuaneVelEventActionBaseArgs
	{
		/// <summary>
		/// QuaneVelEventActionLogDescriptorArgs log.
		/// </summary>
		protected QuaneVelLogDescriptor m_Log = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionLogDescriptorArgs"/> class.
		/// </summary>
		public QuaneVelEventActionLogDescriptorArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionLogDescriptorArgs"/> class.
		/// </summary>
		/// <param name="invokeid">  invokeid</param>
		/// <param name="success">   success</param>
		/// <param name="exception"> exception</param>
		/// <param name="log">       log</param>
		public QuaneVelEventActionLogDescriptorArgs(String invokeid, Boolean success, Exception exception, QuaneVelLogDescriptor log) :
			base(invokeid, success, exception)
		{
			// store arguments
			this.m_Log = log;
		}

		/// <summary>
		/// Gets log.
		/// </summary>
		/// <value>
		/// The log.
		/// </value>
		public QuaneVelLogDescriptor Log
		{
			get
			{
				return this.m_Log;
			}
		}

	} // QuaneVelEventActionLogDescriptorArgs Class
	#endregion QuaneVelEventActionLogDescriptorArgs

	#region QuaneVelEventActionErrorDescriptorArgs
	/// <summary>
	/// Result of an action on an error entry; the entry stays owned by the caller.
	/// </summary>
	public class QuaneVelEventActionErrorDescriptorArgs : QuaneVelEventActionBaseArgs
	{
		/// <summary>
		/// QuaneVelEventActionErrorDescriptorArgs error.
		/// </summary>
		protected QuaneVelErrorDescriptor m_Error = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionErrorDescriptorArgs"/> class.
		/// </summary>
		public QuaneVelEventActionErrorDescriptorArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionErrorDescriptorArgs"/> class.
		/// </summary>
		/// <param name="invokeid">  invokeid</param>
		/// <param name="success">   success</param>
		/// <param name="exception"> exception</param>
		/// <param name="error"> error</param>
		public QuaneVelEventActionErrorDescriptorArgs(String invokeid, Boolean success, Exception exception, QuaneVelErrorDescriptor error) :
			base(invokeid, success, exception)
		{
			// store arguments
			this.m_Error = error;
		}

		/// <summary>
		/// Gets error.
		/// </summary>
		/// <value>
		/// The error.
		/// </value>
		public QuaneVelErrorDescriptor Error
		{
			get
			{
				return this.m_Error;
			}
		}
	} // QuaneVelEventActionErrorDescriptorArgs Class
	#endregion QuaneVelEventActionErrorDescriptorArgs

	#region QuaneVelEventRemovePlantNodeValidArgs
	/// <summary>
	/// Asks handlers whether a plant node may be removed; setting Cancel keeps it.
	/// </summary>
	public class QuaneVelEventRemovePlantNodeValidArgs : QuaneVelEventCancelBaseArgs
	{
		/// <summary>
		/// QuaneVelEventRemovePlantNodeValidArgs node.
		/// </summary>
		protected IQuaneVelPlantNode m_Node = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventRemovePlantNodeValidArgs"/> class.
		/// </summary>
		public QuaneVelEventRemovePlantNodeValidArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventRemovePlantNodeValidArgs"/> class.
		/// </summary>
		/// <param name="invokeid"> invokeid</param>
		/// <param name="node">     node</param>
		public QuaneVelEventRemovePlantNodeValidArgs(String invokeid, IQuaneVelPlantNode node) : base(invokeid)
		{
			// store arguments
			this.m_Node = node;
		}

		/// <summary>
		/// Disposes the object.
		/// </summary>
		/// <param name="disposing">
		/// Flags whether called from the Dispose method or not.
		/// </param>
		/// <returns>flag</returns>
		protected override Boolean Dispose(Boolean disposing)
		{
			// Drops the node reference so it is no longer held after disposal.
			this.m_Node = null;
			return base.Dispose(disposing);
		}

		/// <summary>
		/// Gets node.
		/// </summary>
		/// <value>
		/// The node.
		/// </value>
		public IQuaneVelPlantNode Node
		{
			get
			{
				return this.m_Node;
			}
		}
	} // QuaneVelEventRemovePlantNodeValidArgs Class
	#endregion QuaneVelEventRemovePlantNodeValidArgs

	#region QuaneVelEventAddPlantNodeValidArgs
	/// <summary>
	/// Asks handlers whether a plant node may be added under a parent after a previous sibling,
	/// with its caption, icon and linked project node; setting Cancel refuses it.
	/// </summary>
	public class QuaneVelEventAddPlantNodeValidArgs : QuaneVelEventCancelBaseArgs
	{
		/// <summary>
		/// QuaneVelEventAddPlantNodeValidArgs parent.
		/// </summary>
		protected IQuaneVelPlantNode m_Parent = null;

		/// <summary>
		/// QuaneVelEventAddPlantNodeValidArgs previous.
		/// </summary>
		protected IQuaneVelPlantNode m_Previous = null;

		/// <summary>
		/// QuaneVelEventAddPlantNodeValidArgs caption.
		/// </summary>
		protected String m_Caption = "";

		/// <summary>
		/// QuaneVelEventAddPlantNodeValidArgs icon.
		/// </summary>
		protected System.Drawing.Icon m_Icon = null;

		/// <summary>
		/// QuaneVelEventAddPlantNodeValidArgs projnode.
		/// </summary>
		protected IQuaneVelProjectNode m_ProjNode = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventAddPlantNodeValidArgs"/> class.
		/// </summary>
		public QuaneVelEventAddPlantNodeValidArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventAddPlantNodeValidArgs"/> class.
		/// </summary>
		/// <param name="invokeid">  invokeid</param>
		/// <param name="parent">    parent</param>
		/// <param name="previous">  previous</param>
		/// <param name="caption">   caption</param>
		/// <param name="icon">      icon</param>
		/// <param name="projnode">  projnode</param>
		public QuaneVelEventAddPlantNodeValidArgs(String invokeid, IQuaneVelPlantNode parent, IQuaneVelPlantNode previous, String caption, System.Drawing.Icon icon, IQuaneVelProjectNode projnode) : base(invokeid)
		{
			// store arguments
			this.m_Parent = parent;
			this.m_Previous = previous;
			this.m_Caption = caption;
			this.m_Icon = icon;
			this.m_ProjNode = projnode;
		}

		/// <summary>
		/// Disposes the object.
		/// </summary>
		/// <param name="disposing">
		/// Flags whether called from the Dispose method or not.
		/// </param>
		/// <returns>flag</returns>
		protected override Boolean Dispose(Boolean disposing)
		{
			// The references are cleared but the icon is not disposed. Caption is kept and stays
			// readable after disposal.
			this.m_Parent = null;
			this.m_Previous = null;
			this.m_Icon = null;
			this.m_ProjNode = null;
			return base.Dispose(disposing);
		}

		/// <summary>
		/// Gets parent.
		/// </summary>
		/// <value>
		/// The parent.
		/// </value>
		public IQuaneVelPlantNode Parent
		{
			get
			{
				return this.m_Parent;
			}
		}

		/// <summary>
		/// Gets previous.
		/// </summary>
		/// <value>
		/// The previous.
		/// </value>
		public IQuaneVelPlantNode Previous
		{
			get
			{
				return this.m_Previous;
			}
		}

		/// <summary>
		/// Gets caption.
		/// </summary>
		/// <value>
		/// The caption.
		/// </value>
		public String Caption
		{
			get
			{
				return this.m_Caption;
			}
		}

		/// <summary>
		/// Gets icon.
		/// </summary>
		/// <value>
		/// The icon.
		/// </value>
		public System.Drawing.Icon Icon
		{
			get
			{
				return this.m_Icon;
			}
		}

		/// <summary>
		/// Gets projnode.
		/// </summary>
		/// <value>
		/// The projnode.
		/// </value>
		public IQuaneVelProjectNode ProjNode
		{
			get
			{
				return this.m_ProjNode;
			}
		}
	} // QuaneVelEventAddPlantNodeValidArgs Class
	#endregion QuaneVelEventAddPlantNodeValidArgs

	#region QuaneVelEventActionCatalogueNodeArgs
	/// <summary>
	/// Result of an action on a catalogue node.
	/// </summary>
	public class QuaneVelEventActionCatalogueNodeArgs : QuaneVelEventActionBaseArgs
	{
		/// <summary>
		/// QuaneVelEventActionCatalogueNodeArgs cataloguenode.
		/// </summary>
		protected IQuaneVelCatalogueNode m_CatalogueNode = null;

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionCatalogueNodeArgs"/> class.
		/// </summary>
		public QuaneVelEventActionCatalogueNodeArgs()
		{
		}

		/// <summary>
		/// Initializes a new instance of the
		/// <see cref="QuaneVelEventActionCatalogueNodeArgs"/> class.
		/// </summary>
		/// <param name="invokeid">       invokeid</param>
		/// <param name="success">        success</param>
		/// <param name="exception">      exception</param>
		/// <param name="cataloguenode">  cataloguenode</param>
		public QuaneVelEventActionCatalogueNodeArgs(String invokeid, Boolean success, Exception exception, IQuaneVelCatalogueNode cataloguenode) : 
			base(invokeid, success, exception)
		{
			// store arguments
			this.m_CatalogueNode = cataloguenode;
		}

		/// <summary>
		/// Gets catalogueNode.
		/// </summary>
		/// <value>
		/// The catalogueNode.
		/// </value>
		public Object CatalogueNode
		{
			// The property type is Object, so callers must cast it back to IQuaneVelCatalogueNode.
			get
			{
				return this.m_CatalogueNode;
			}
		}

	} // QuaneVelEventActionCatalogueNodeArgs Class
	#endregion QuaneVelEventActionCatalogueNodeArgs

	#region QuaneVelEventMessageArgs
	/// <summary>
	/// Message notice. Chains to the parameterless base, so InvokeId is empty and Success is false.
	/// </summary>
	public class QuaneVelEventMessageArgs : QuaneVelEventActionBaseArgs
	{
		/// <summary>
		/// QuaneVelEventMessageArgs message.
		/// </summary>
		protected String m_Message = "";

		/// <summary>
		/// Initializes a new instance of the <see cref="QuaneVelEventMessageArgs"/> class.
		/// </summary>
		/// <param name="message"> message</param>
		public QuaneVelEventMessageArgs(String message)
		{
			// store arguments
			this.m_Message = message;
		}

		/// <summary>
		/// Gets message.
		/// </summary>
		/// <value>
		/// The message.
		/// </value>
		public String Message
		{
			get
			{
				return this.m_Message;
			}
		}
	} // QuaneVelEventMessageArgs Class
	#endregion QuaneVelEventMessageArgs

} // namespace JALREFEN.EventArgs
