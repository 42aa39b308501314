/*
 * Presents DTM user-interface function objects that live on the far side of an invocation channel
 * as local implementations of the IDtmUiFunction family of interfaces. Each class matches one
 * interface level (base function, command, control, non-modal, dual-mode, modal), adds only the
 * members that level introduces and inherits the rest. Every property, method and Begin/End pair
 * is forwarded by passing its member name and arguments to helpers inherited from RootRemoteProxy.
 * The non-modal proxy also keeps local delegates for three events. Incoming RaiseEvent calls look
 * these up by name, and the proxy calls CheckKeepAlive or CheckAllowCollection as listeners come
 * and go.
 */
using System;
using System.Diagnostics.CodeAnalysis;

using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Frame.Storage;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
	#region Proxy for IDtmUiFunction implementations

	/// <summary> Proxy class in the Surrogate (running on .NET4) for all services that the Clr4SurrogateHost is exposing to the Clr2Frame.
	/// </summary>
	internal class DtmUiFunctionRemoteProxy : RootRemoteProxy, IDtmUiFunction
	{
		/// <summary>
		/// Every subclass below passes these three arguments straight to its base, so each instance
		/// is bound to one object reference, object table and invocation channel.
		/// </summary>
		public DtmUiFunctionRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
			: base(objectReference, managedObjectTable, remoteInvocation)
		{
		}

		#region IDtmUiFunction Members

		string IDtmUiFunction.DtmSystemGuiLabel
		{
			// The string is all that identifies the remote member, so it must match the interface
			// member name exactly; a typo would reach the other side as a different or unknown
			// property.
			get	{return InvokePropertyGet<string>("DtmSystemGuiLabel");}
			set	{InvokePropertySet("DtmSystemGuiLabel", value);}
		}

		TraceEventType IDtmUiFunction.TraceLevel
		{
			get	{return InvokePropertyGet<TraceEventType>("TraceLevel");}
			set	{InvokePropertySet("TraceLevel", value);}
		}

		/// <summary>
		/// The IAsyncResult returned here is the handle the caller later passes to EndInit. The
		/// callback and asyncState are forwarded with the other arguments rather than handled in
		/// this class.
		/// </summary>
		IAsyncResult IDtmUiFunction.BeginInit(string dtmRootPath, int functionId, string initData, TypeInfo dtmTypeInfo, IDtmUiMessaging dtmUiMessaging, UserInfo userInfo, IFrame frame, CloseMeRequestHandler closeMeRequestCallback, Guid invokeId, bool showIdentificationArea, ProgressCallback progress, AsyncCallback callback, object asyncState)
		{
			return InvokeBeginAsyncMethod("BeginInit", dtmRootPath, functionId, initData, dtmTypeInfo, dtmUiMessaging, userInfo, frame, closeMeRequestCallback, invokeId, showIdentificationArea, progress, callback, asyncState);
		}

		void IDtmUiFunction.EndInit(IAsyncResult asyncResult)
		{
			InvokeEndAsyncMethodVoid("EndInit", asyncResult);
		}


		IAsyncResult IDtmUiFunction.BeginClose(ProgressCallback progress, AsyncCallback callback, object asyncState)
		{
			return InvokeBeginAsyncMethod("BeginClose", progress, callback, asyncState);
		}

		/// <summary>
		/// EndClose uses the generic End helper to type its FunctionResult, while EndInit above,
		/// which returns nothing, uses the void form.
		/// </summary>
		FunctionResult IDtmUiFunction.EndClose(IAsyncResult asyncResult)
		{
			return InvokeEndAsyncMethod<FunctionResult>("EndClose", asyncResult);
		}

		#endregion
	}


	/// <summary> Proxy class in the Surrogate (running on .NET4) for all CommandFunction services/interfaces.
	/// </summary>
	internal class DtmUiCommandFunctionRemoteProxy : DtmUiFunctionRemoteProxy, IDtmUiCommandFunction
	{
		public DtmUiCommandFunctionRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
			: base(objectReference, managedObjectTable, remoteInvocation)
		{
		}


		// no events

		#region IDtmUiCommandFunction Members

		// no properties

		IAsyncResult ICommandFunction.BeginExecute(int functionId, FdtList<FunctionArgument> parameters, ProgressCallback progress, AsyncCallback callback, object asyncState)
		{
			// The returned IAsyncResult is the handle later given to either CancelExecute or
			// EndExecute.
			return InvokeBeginAsyncMethod("BeginExecute", functionId, parameters, progress, callback, asyncState);
		}

		void ICommandFunction.CancelExecute(IAsyncResult asyncResult)
		{
			// Cancellation has its own helper, separate from the End call, and takes the same
			// IAsyncResult that BeginExecute handed out.
			InvokeCancelAsyncMethod("CancelExecute", asyncResult);
		}

		FunctionResult ICommandFunction.EndExecute(IAsyncResult asyncResult)
		{
			return InvokeEndAsyncMethod<FunctionResult>("EndExecute", asyncResult);
		}

		#endregion
	}


	/// <summary> Proxy class in the Surrogate (running on .NET4) for all ControlFunction services/interfaces.
	/// </summary>
	internal class DtmUiControlFunctionRemoteProxy : DtmUiFunctionRemoteProxy, IDtmUiControlFunction
	{
		public DtmUiControlFunctionRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
			: base(objectReference, managedObjectTable, remoteInvocation)
		{
		}


		// no events
		// no properties

		#region IDtmUiControlFunction Members
		public object CreateControl()
		{
			// The helper is typed to IUiControl, but the method returns object, so callers receive
			// the control only as object and must cast it.
			return InvokeSynchroneousMethod<IUiControl>("CreateControl");
		}

		public void ControlLoaded()
		{
			InvokeSynchroneousMethodVoid("ControlLoaded");
		}
		#endregion
	}

	/// <summary> Proxy class in the Surrogate (running on .NET4) for all UiFunctionNonModal services/interfaces.
	/// </summary>
	internal class DtmUiFunctionNonModalRemoteProxy : DtmUiControlFunctionRemoteProxy, IDtmUiFunctionNonModal
	{
		/// <summary>
		/// One lock guards all three delegate fields, so each add or remove and its keep-alive or
		/// collection check happen as one step.
		/// </summary>
		private readonly object _eventHandlerLock = new object();

		/// <summary>
		/// A null field means the event has no listener; EventsIsRegisted relies on this.
		/// </summary>
		private DataSourceChangedHandler _dataSourceChanged;
		private ParametersSummaryStateChangedHandler _parametersSummaryStateChanged;
		private ServiceModeActiveChangedHandler _serviceModeActiveChanged;


		public DtmUiFunctionNonModalRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
			: base(objectReference, managedObjectTable, remoteInvocation)
		{
		}

		#region IDtmUiFunctionNonModal Members

		event DataSourceChangedHandler IDtmUiFunctionNonModal.DataSourceChanged
		{
			// CheckKeepAlive runs on every add, even when listeners are already attached; two adds
			// give two calls.
			add {lock(_eventHandlerLock) {_dataSourceChanged += value; CheckKeepAlive();}}
			// The collection check runs only once the field becomes null. With two handlers
			// attached, removing one leaves the field non-null and skips the check, and removing
			// the second clears it and calls CheckAllowCollection. Removing a handler that was
			// never added leaves the field unchanged, so on an already empty field the check runs
			// again.
			remove {lock(_eventHandlerLock) {_dataSourceChanged -= value; if (_dataSourceChanged == null) {CheckAllowCollection();}}}
		}

		event ParametersSummaryStateChangedHandler IDtmUiFunctionNonModal.ParametersSummaryStateChanged
		{
			add {lock(_eventHandlerLock) {_parametersSummaryStateChanged += value; CheckKeepAlive();}}
			remove {lock(_eventHandlerLock) {_parametersSummaryStateChanged -= value; if (_parametersSummaryStateChanged == null) {CheckAllowCollection();}}}
		}

		event ServiceModeActiveChangedHandler IDtmUiFunctionNonModal.ServiceModeActiveChanged
		{
			add {lock(_eventHandlerLock) {_serviceModeActiveChanged += value; CheckKeepAlive();}}
			remove {lock(_eventHandlerLock) {_serviceModeActiveChanged -= value; if (_serviceModeActiveChanged == null) {CheckAllowCollection();}}}
		}

		#endregion

		#region IDtmUiFunctionNonModal Properties

		/// <summary>
		/// These read-only properties are fetched from the remote object on each access; this class
		/// caches nothing.
		/// </summary>
		UiOperationMode IDtmUiFunctionNonModal.OperationMode
		{
			get	{return InvokePropertyGet<UiOperationMode>("OperationMode");}
		}
		ParametersSummaryState IDtmUiFunctionNonModal.CurrentParameterSummaryState
		{
			get	{return InvokePropertyGet<ParametersSummaryState>("CurrentParameterSummaryState");}
		}
		DataSource IDtmUiFunctionNonModal.CurrentDataSource
		{
			get	{return InvokePropertyGet<DataSource>("CurrentDataSource");}
		}

		IApplicationSpecificActions IDtmUiFunctionNonModal.CustomActions
		{
			get	{return InvokePropertyGet<IApplicationSpecificActions>("CustomActions");}
		}
		IStandardActions IDtmUiFunctionNonModal.StandardActions
		{
			get	{return InvokePropertyGet<IStandardActions>("StandardActions");}
		}
		#endregion

		#region Event handling

		/// <summary> Raises the event with the given name on the proxy of the local object.
		/// </summary>
		internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
		{
			Delegate eventDelegate;

			// An unknown name returns null without raising anything. A known name with no
			// listeners still reaches DoRaiseEvent with a null delegate. The field is read once
			// without the lock, and because delegates are immutable, a later add or remove does
			// not change the instance passed on.
			switch (eventName)
			{
				case "DataSourceChanged":				eventDelegate = _dataSourceChanged; break;
				case "ParametersSummaryStateChanged":	eventDelegate = _parametersSummaryStateChanged; break;
				case "ServiceModeActiveChanged":		eventDelegate = _serviceModeActiveChanged; break;
				default: return null;
			}

			return DoRaiseEvent(eventDelegate, parameters);
		}

		/// <summary> Gets true, if at least one event listener is attached to the proxy.
		/// </summary>
		protected override bool EventsIsRegisted()
		{
			// One non-null field is enough; the result turns false only after all three events
			// have lost their last listener.
			return (_dataSourceChanged != null) || (_parametersSummaryStateChanged != null) || (_serviceModeActiveChanged != null);
		}
		#endregion
	}


	/// <summary> Proxy class in the Surrogate (running on .NET4) for all DualMode UiFunction services/interfaces.
	/// </summary>
	[SuppressMessage("Microsoft.Maintainability", "CA1501:AvoidExcessiveInheritance", Justification = "It is the real hierarchy in FDT2 specification.")]
	internal class DtmUiFunctionDualModeRemoteProxy : DtmUiFunctionNonModalRemoteProxy, IDtmUiFunctionDualMode
	{
		/// <summary>
		/// This class adds no members; it exists so the object also implements
		/// IDtmUiFunctionDualMode on top of the non-modal behaviour.
		/// </summary>
		public DtmUiFunctionDualModeRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
			: base(objectReference, managedObjectTable, remoteInvocation)
		{
		}

		// no events
		// no properties
	}

	/// <summary> Proxy class in the Surrogate (running on .NET4) for all UiFunctionModal implementations.
	/// </summary>
	internal class DtmUiFunctionModalRemoteProxy : DtmUiControlFunctionRemoteProxy, IDtmUiFunctionModal
	{
		/// <summary>
		/// This class derives from the control proxy, not the non-modal one, so it has no events
		/// and no RaiseEvent handling of its own.
		/// </summary>
		public DtmUiFunctionModalRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
			: base(objectReference, managedObjectTable, remoteInvocation)
		{
		}

		// no events
		// no properties
	}

	#endregion
}
