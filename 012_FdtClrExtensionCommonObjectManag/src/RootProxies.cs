/*
 * Presents a DTM object and its role-access object, both living on the far side of an invocation
 * channel, as local IDtm and IDtmRoleAccess implementations. Each property, synchronous method and
 * Begin/End pair forwards its member name and arguments through inherited invocation helpers and
 * returns whatever comes back. DtmRemoteProxy also holds four event delegates under one lock.
 * Adding a listener triggers CheckKeepAlive, removing the last listener of an event triggers
 * CheckAllowCollection, and RaiseEvent dispatches incoming remote events to the delegates by name.
 * GetDtmRoleAccess returns an IDtmRoleAccess, whose Dispose is forwarded as a call named
 * "Dispose".
 */
using System;

using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Frame;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
	#region Proxy for classes derived from ObjectMarshalByRefObject

	/// <summary> Proxy class in the Surrogate (running on .NET4) host for a DTM.
	/// </summary>
	internal class DtmRemoteProxy : RootRemoteProxy, IDtm
	{
		/// <summary>
		/// This lock serializes changes to the four delegate fields together with the keep-alive
		/// and collection checks that follow each change.
		/// </summary>
		private readonly object _eventHandlerLock = new object();

		/// <summary>
		/// Each field is null while its event has no listener, which both the remove accessors and
		/// EventsIsRegisted test for.
		/// </summary>
		private ActiveTypeChangedEventHandler _activeTypeChanged;
		private OnlineStateChangedEventHandler _onlineStateChanged;
		private DeviceTypeCheckFinishedEventHandler _deviceTypeCheckFinished;
		private CommunicationInProgressChangedEventHandler _communicationInProgressChanged;
		

		public DtmRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
			: base(objectReference, managedObjectTable, remoteInvocation)
		{
		}

		#region IDtm Members

		event ActiveTypeChangedEventHandler IDtm.ActiveTypeChanged
		{
			// Every add calls CheckKeepAlive, including when the event already has listeners, so
			// three subscriptions mean three calls.
			add {lock(_eventHandlerLock) {_activeTypeChanged += value; CheckKeepAlive();}}
			// CheckAllowCollection runs only when this removal leaves the field null. With two
			// listeners, the first removal skips it and the second triggers it. Removing a handler
			// that was never added leaves a null field null, so the check runs again.
			remove {lock(_eventHandlerLock) {_activeTypeChanged -= value; if (_activeTypeChanged == null) {CheckAllowCollection();}}}
		}

		event OnlineStateChangedEventHandler IDtm.OnlineStateChanged
		{
			add {lock(_eventHandlerLock) {_onlineStateChanged += value; CheckKeepAlive();}}
			remove {lock(_eventHandlerLock) {_onlineStateChanged -= value; if (_onlineStateChanged == null) {CheckAllowCollection();}}}
		}

		event DeviceTypeCheckFinishedEventHandler IDtm.DeviceTypeCheckFinished
		{
			add {lock(_eventHandlerLock) {_deviceTypeCheckFinished += value; CheckKeepAlive();}}
			remove {lock(_eventHandlerLock) {_deviceTypeCheckFinished -= value; if (_deviceTypeCheckFinished == null) {CheckAllowCollection();}}}
		}

		event CommunicationInProgressChangedEventHandler IDtm.CommunicationInProgressChanged
		{
			add {lock(_eventHandlerLock) {_communicationInProgressChanged += value; CheckKeepAlive();}}
			remove {lock(_eventHandlerLock) {_communicationInProgressChanged -= value; if (_communicationInProgressChanged == null) {CheckAllowCollection();}}}
		}


		/// <summary>
		/// None of the getters cache: each access makes a fresh call, and the generic type argument
		/// sets the returned interface type.
		/// </summary>
		IDtmInformation IDtm.DtmInformation
		{
			get	{return InvokePropertyGet<IDtmInformation>("DtmInformation");}
		}

		IDtmUiMessaging IDtm.DtmUiMessaging
		{
			get	{return InvokePropertyGet<IDtmUiMessaging>("DtmUiMessaging");}
		}


		IHardwareInformation IDtm.HardwareInformation
		{
			get	{return InvokePropertyGet<IHardwareInformation>("HardwareInformation");}
		}

		IOnlineOperation IDtm.OnlineOperations
		{
			get	{return InvokePropertyGet<IOnlineOperation>("OnlineOperations");}
		}

		IChannels IDtm.Channels
		{
			get	{return InvokePropertyGet<IChannels>("Channels");}
		}

		IDeviceData IDtm.DeviceData
		{
			get	{return InvokePropertyGet<IDeviceData>("DeviceData");}
		}

		IInstanceData IDtm.InstanceData
		{
			get	{return InvokePropertyGet<IInstanceData>("InstanceData");}
		}

		IFunction IDtm.Functions
		{
			get	{return InvokePropertyGet<IFunction>("Functions");}
		}

		ICommandFunction IDtm.CommandFunction
		{
			get	{return InvokePropertyGet<ICommandFunction>("CommandFunction");}
		}

		INetworkData IDtm.NetworkData
		{
			get	{return InvokePropertyGet<INetworkData>("NetworkData");}
		}

		IProcessData IDtm.ProcessData
		{
			get	{return InvokePropertyGet<IProcessData>("ProcessData");}
		}

		IProcessImage IDtm.ProcessImage
		{
			get	{return InvokePropertyGet<IProcessImage>("ProcessImage");}
		}

		IChildDtmEvents IDtm.ChildDtmEvents
		{
			get	{return InvokePropertyGet<IChildDtmEvents>("ChildDtmEvents");}
		}

		IComparison IDtm.Comparison
		{
			get	{return InvokePropertyGet<IComparison>("Comparison");}
		}

		IReporting IDtm.Reporting
		{
			get	{return InvokePropertyGet<IReporting>("Reporting");}
		}

		INetworkInfoValidation IDtm.NetworkInfoValidation
		{
			get	{return InvokePropertyGet<INetworkInfoValidation>("NetworkInfoValidation");}
		}

		IPorts IDtm.Ports
		{
			get	{return InvokePropertyGet<IPorts>("Ports");}
		}

		IDtmMessaging IDtm.DtmMessaging
		{
			get	{return InvokePropertyGet<IDtmMessaging>("DtmMessaging");}
		}

		IInstanceCustomConfiguration IDtm.InstanceCustomConfiguration
		{
			get	{return InvokePropertyGet<IInstanceCustomConfiguration>("InstanceCustomConfiguration");}
		}

		IDeviceCustomConfiguration IDtm.DeviceCustomConfiguration
		{
			get	{return InvokePropertyGet<IDeviceCustomConfiguration>("DeviceCustomConfiguration");}
		}

		/// <summary>
		/// Value results such as Version and Guid go through the same generic helper as the
		/// interface-typed properties above.
		/// </summary>
		Version IDtm.FdtVersion
		{
			get	{return InvokePropertyGet<Version>("FdtVersion");}
		}

		Guid IDtm.DtmSystemTag
		{
			get	{return InvokePropertyGet<Guid>("DtmSystemTag");}
		}

		string IDtm.DtmSystemGuiLabel
		{
			get	{return InvokePropertyGet<string>("DtmSystemGuiLabel");}
			// Setting the label forwards the value under the same member name the getter uses.
			set	{InvokePropertySet("DtmSystemGuiLabel", value);}
		}

		TypeInfo IDtm.ActiveType
		{
			get	{return InvokePropertyGet<TypeInfo>("ActiveType");}
		}

		TraceEventType IDtm.TraceLevel
		{
			get	{return InvokePropertyGet<TraceEventType>("TraceLevel");}
			set	{InvokePropertySet("TraceLevel", value);}
		}


		// methods of the IDtm interface

		void IDtm.Init(string dtmRootPath, string dtmInitData, Guid dtmSystemTag, UserInfo userInfo, Fdt.Frame.IFrame frame)
		{
			// Init and the other synchronous calls return only after the helper returns, unlike
			// the Begin/End pairs, which hand back an IAsyncResult at once.
			InvokeSynchroneousMethodVoid("Init", dtmRootPath, dtmInitData, dtmSystemTag, userInfo, frame);
		}

		void IDtm.InitData(Guid typeId, Fdt.Frame.Storage.IDataset dataset)
		{
			InvokeSynchroneousMethodVoid("InitData", typeId, dataset);
		}

		void IDtm.LoadData(Fdt.Frame.Storage.IDataset dataset, bool isCloned, FdtList<ChangedTopologyNodes> newChildTopology)
		{
			// Both LoadData overloads send the same member name, "LoadData"; they differ only in
			// the arguments that follow it.
			InvokeSynchroneousMethodVoid("LoadData", dataset, isCloned, newChildTopology);
		}

		void IDtm.LoadData(Guid newTypeId, Fdt.Frame.Storage.IDataset dataset)
		{
			InvokeSynchroneousMethodVoid("LoadData", newTypeId, dataset);
		}

		IAsyncResult IDtm.BeginConfiguration(ProgressCallback progress, AsyncCallback callback, object asyncState)
		{
			// The IAsyncResult returned here must later be passed to EndConfiguration to complete
			// the pair.
			return InvokeBeginAsyncMethod("BeginConfiguration", progress, callback, asyncState);
		}

		void IDtm.EndConfiguration(IAsyncResult asyncResult)
		{
			InvokeEndAsyncMethodVoid("EndConfiguration", asyncResult);
		}

		void IDtm.Run()
		{
			InvokeSynchroneousMethodVoid("Run");
		}

		void IDtm.EnableCommunication(Fdt.Frame.ICommunicationChannelProxy parentCommunicationChannel, ConnectMode onlineConnectMode)
		{
			// The parent channel and connect mode are forwarded as plain arguments;
			// DisableCommunication below sends the name with no arguments.
			InvokeSynchroneousMethodVoid("EnableCommunication", parentCommunicationChannel, onlineConnectMode);
		}

		void IDtm.DisableCommunication()
		{
			InvokeSynchroneousMethodVoid("DisableCommunication");
		} 

		IAsyncResult IDtm.BeginStopCommunication(ProgressCallback progress, AsyncCallback callback, object asyncState)
		{
			// BeginStopCommunication pairs with EndStopCommunication through the returned
			// IAsyncResult, like the other Begin/End pairs here.
			return InvokeBeginAsyncMethod("BeginStopCommunication", progress, callback, asyncState);
		}

		void IDtm.EndStopCommunication(IAsyncResult asyncResult)
		{
			InvokeEndAsyncMethodVoid("EndStopCommunication", asyncResult);
		}

		IAsyncResult IDtm.BeginRelease(bool deleteInstance, ProgressCallback progress, System.AsyncCallback callback, object asyncState)
		{
			// deleteInstance travels with the progress, callback and state arguments; the release
			// is completed only by passing the returned handle to EndRelease.
			return InvokeBeginAsyncMethod("BeginRelease", deleteInstance, progress, callback, asyncState);
		}

		void IDtm.EndRelease(IAsyncResult asyncResult)
		{
			InvokeEndAsyncMethodVoid("EndRelease", asyncResult);
		}

		IDtmRoleAccess IDtm.GetDtmRoleAccess(Guid roleId)
		{
			// This uses the two-type-argument helper, naming both the IDtmRoleAccess result type
			// and the Guid argument type, unlike the other synchronous calls in this class.
			return InvokeSynchroneousMethod<IDtmRoleAccess, Guid>("GetDtmRoleAccess", roleId);
		}

		#endregion

		#region Event handling

		/// <summary> Raises the event with the given name on the proxy of the local object.
		/// </summary>
		internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
		{
			Delegate eventDelegate;

			// An unknown event name returns null and raises nothing. A known name whose event has
			// no listeners still passes a null delegate on to DoRaiseEvent. Each field is read
			// once without taking the lock, and because delegates are immutable, concurrent
			// subscriptions do not alter the delegate being raised.
			switch (eventName)
			{
				case "ActiveTypeChanged":				eventDelegate = _activeTypeChanged; break;
				case "OnlineStateChanged":				eventDelegate = _onlineStateChanged; break;
				case "DeviceTypeCheckFinished":			eventDelegate = _deviceTypeCheckFinished; break;
				case "CommunicationInProgressChanged":	eventDelegate = _communicationInProgressChanged; break;
				default: return null;
			}

			return DoRaiseEvent(eventDelegate, parameters);
		}

		/// <summary> Gets true, if at least one event listener is attached to the proxy.
		/// </summary>
		protected override bool EventsIsRegisted()
		{
			// Any single non-null field makes this true; it becomes false only after all four
			// events have lost their last listener.
			return 	(_activeTypeChanged != null) ||
					(_onlineStateChanged != null) ||
					(_deviceTypeCheckFinished != null) ||
					(_communicationInProgressChanged != null);
		}
		#endregion
	}


	/// <summary> Proxy class in the Surrogate (running on .NET4) host for the role access of a DTM.
	/// </summary>
	internal class DtmRoleAccessRemoteProxy : RemoteProxyBase, IDtmRoleAccess
	{
		/// <summary>
		/// This class derives from RemoteProxyBase rather than RootRemoteProxy and declares no
		/// events, so it has no RaiseEvent or EventsIsRegisted override.
		/// </summary>
		public DtmRoleAccessRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
			: base(objectReference, managedObjectTable, remoteInvocation)
		{}

		#region IDtmRoleAccess Members

		/// <summary>
		/// Each role-access getter forwards its own member name, just as the matching IDtm
		/// properties do.
		/// </summary>
		IDeviceData IDtmRoleAccess.DeviceData
		{
			get	{return InvokePropertyGet<IDeviceData>("DeviceData");}
		}

		IInstanceData IDtmRoleAccess.InstanceData
		{
			get	{return InvokePropertyGet<IInstanceData>("InstanceData");}
		}

		IFunction IDtmRoleAccess.Functions
		{
			get	{return InvokePropertyGet<IFunction>("Functions");}
		}

		ICommandFunction IDtmRoleAccess.CommandFunction
		{
			get	{return InvokePropertyGet<ICommandFunction>("CommandFunction");}
		}

		INetworkData IDtmRoleAccess.NetworkData
		{
			get	{return InvokePropertyGet<INetworkData>("NetworkData");}
		}

		IProcessData IDtmRoleAccess.ProcessData
		{
			get	{return InvokePropertyGet<IProcessData>("ProcessData");}
		}

		IComparison IDtmRoleAccess.Comparison
		{
			get	{return InvokePropertyGet<IComparison>("Comparison");}
		}

		IReporting IDtmRoleAccess.Reporting
		{
			get	{return InvokePropertyGet<IReporting>("Reporting");}
		}

		void IDisposable.Dispose()
		{
			// Disposing forwards a synchronous call named "Dispose" to the remote object; this
			// class does nothing else locally.
			InvokeSynchroneousMethodVoid("Dispose");
		}
		#endregion
	}
	#endregion
}
