/*
 * Provides the shared base for a DTM container: it tracks who still uses a DTM through three
 * reference counters, exposes the DTM's identity from its attached data object, and turns progress
 * operations and open UI functions into enter and leave notifications on Events. Derived classes
 * supply start, wait and release behaviour, the underlying DTM object and the event wiring for the
 * data object. ActiveStateChanged is raised only when CheckActiveStateChanged finds the container
 * inactive.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Fdt;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.FrameComponent.Utilities;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Data;

namespace MelmeNix.Runtime.FdtInterop
{
	internal abstract class DtmContainerBase : BaseAspects, IDtmContainer, IDtmLifeTime
	{
		private readonly Referencer _clientReferences;
		private readonly Referencer _taskReferences;
		private readonly Referencer _dtmReferences;
		/// <summary>
		/// The three Referencer objects are all given this one lock, which IsActive also holds so
		/// its three checks see one consistent state.
		/// </summary>
		private readonly object _referencesLock = new object();
		/// <summary>
		/// Invoke ids of DTM UI functions that are opened but not yet closed; their count is added
		/// to _progressOperationCounter when deciding on progress enter and leave.
		/// </summary>
		private readonly List<string> _openDtmUiFunctions;
		private IDtmData _dtmData;
		/// <summary>
		/// Number of progress operations started and not yet stopped; OnDtmProgressOperationStopped
		/// keeps it at zero or above.
		/// </summary>
		private int _progressOperationCounter;
		/// <summary>
		/// Parsed from DtmId on the first read of SystemTag and reused afterwards.
		/// </summary>
		private Guid? _systemTag;

		protected DtmContainerBase(BaseAspects baseAspects)
			: base(baseAspects)
		{
			_clientReferences = new Referencer(_referencesLock);
			_taskReferences = new Referencer(_referencesLock);
			_dtmReferences = new Referencer(_referencesLock);

			_openDtmUiFunctions = new List<string>();
			Events = new DTMProxyEvents();
		}

		/// <summary>
		/// True while any of the three counters holds a reference; with none left, the container
		/// counts as active only as long as the derived class reports it cannot be disposed.
		/// </summary>
		public bool IsActive
		{
			get
			{
				lock (_referencesLock)
				{
					if (ClientReferences.HasReference) return true;
					if (TaskReferences.HasReference) return true;
					if (DtmReferences.HasReference) return true;

					return CanBeDisposed == false;
				}
			}
		}

		public DateTime LastAccessUtcTime
		{
			get
			{
				var lastAccessClientStubReferences = _clientReferences.LastAccessUtcTime;
				var lastAccessTaskReferences = _taskReferences.LastAccessUtcTime;
				var lastAccessDtmReferences = _dtmReferences.LastAccessUtcTime;

				// Picks the latest of the three times; for example client 10:00, task 10:05 and
				// DTM 10:02 give 10:05.
				var reference = (lastAccessClientStubReferences > lastAccessTaskReferences) ? lastAccessClientStubReferences : lastAccessTaskReferences;
				reference = (lastAccessDtmReferences > reference) ? lastAccessDtmReferences : reference;

				return reference;
			}
		}

		public event ActiveStateChangedEvent ActiveStateChanged;

		public Referencer ClientReferences
		{
			get
			{
				return _clientReferences;
			}
		}

		public Referencer TaskReferences
		{
			get
			{
				return _taskReferences;
			}
		}

		public Referencer DtmReferences
		{
			get
			{
				return _dtmReferences;
			}
		}

		public DTMProxyEvents Events { get; private set; }

		public IEnumerable<BusCategory> ActiveProtocols
		{
			get
			{
				return _dtmData.ActiveProtocols;
			}
			set
			{
				// A null assignment is stored as an empty list; otherwise the sequence is copied,
				// so later changes to the caller's collection do not reach the stored value.
				var protocols = (value == null)
					? new List<BusCategory>()
					: value.ToList();

				// Wrapped read-only so readers of ActiveProtocols cannot alter the stored list;
				// the same instance is passed to the change hook.
				var readOnlyCollection = protocols.AsReadOnly();

				_dtmData.ActiveProtocols = readOnlyCollection;
				OnActiveProtocolsChanged(readOnlyCollection);
			}
		}

		public IDtmData DtmData
		{
			get
			{
				return _dtmData;
			}
			internal set
			{
				// Assigning the same instance again does nothing, which keeps event handlers from
				// being registered twice.
				if (ReferenceEquals(_dtmData, value)) return;

				// Unregistration takes no argument and runs while the field still refers to the
				// old data object, so it must happen before the assignment.
				if (_dtmData != null) UnregisterFromDtmDataEvents();

				_dtmData = value;
				RegisterForDtmDataEvents(_dtmData);
			}
		}

		public string DtmId
		{
			get
			{
				var dtmId = DtmData.DtmId;
				return dtmId;
			}
		}

		public Guid SystemTag
		{
			get
			{
				// new Guid throws FormatException when DtmId is not in a GUID format; the
				// assignment then never happens, so the next read tries again.
				var systemTag = _systemTag ?? (_systemTag = new Guid(DtmId));
				return systemTag.Value;
			}
		}

		public TypeInfoProvider DtmDeviceTypeInfo
		{
			get
			{
				var dtmDeviceTypeInfo = DtmData.DeviceTypeInfo;
				return dtmDeviceTypeInfo;
			}
		}

		public string SystemGuiLabel
		{
			get
			{
				return DtmData.XmlParameterTag;
			}
		}

		internal IDtm Fdt12XDtmObject
		{
			get
			{
				return GetFdt12XDtm();
			}
		}

		protected IEnvironment Environment { get; set; }

		public abstract FdtList<CommChannelInfo> CommChannelInfos { get; }

		public abstract bool IsRunning { get; }

		public abstract bool HasActiveParent { get; }

		public abstract bool HasActiveChild { get; }

		protected abstract bool CanBeDisposed { get; }

		/// <summary>
		/// Start the DTM so that the DTM-OEM-Frame does not have to wait.
		/// </summary>
		public abstract void StartDtm();

		/// <summary>
		/// Wait until the DTM is started. The DTM-Object is in the started state, when Start() was called.
		/// </summary>
		/// <param name="isGettingParentForChild">Defined the caller, because input must be different for connecting gateway DTM.</param>
		public abstract bool WaitForStarted(bool isGettingParentForChild = false);

		/// <summary>
		/// Wait until the DTM is released.
		/// </summary>
		public abstract bool WaitForReleased();

		/// <summary>
		/// Release the DTM object and sets it to unusable. It cant be used until a WaitForReleased() was successfull
		/// </summary>
		public abstract bool Release();

		/// <summary>
		/// Gets the DTM object.
		/// </summary>
		protected abstract IDtm GetFdt12XDtm();

		/// <summary>
		/// Registers for the dtm data events.
		/// </summary>
		/// <param name="dtmData"></param>
		protected abstract void RegisterForDtmDataEvents(IDtmData dtmData);

		/// <summary>
		/// Unregisters from the dtm data events.
		/// </summary>
		protected abstract void UnregisterFromDtmDataEvents();

		internal void OnDtmProgressOperationStarted()
		{
			_progressOperationCounter += 1;

			RaiseEventWhenProgressableCounterIncreased();
		}

		internal void OnDtmProgressOperationStopped()
		{
			// Extra stop calls are clamped at zero so an unmatched stop cannot make later starts
			// miss the transition from 0 to 1.
			_progressOperationCounter -= 1;
			if (_progressOperationCounter < 0)
			{
				_progressOperationCounter = 0;
			}

			RaiseEventWhenProgressableCounterDecreased();
		}

		internal void OnDtmUiOpening(string invokeId)
		{
			// Added before the check so the opening UI counts toward the total that decides the
			// enter event.
			_openDtmUiFunctions.Add(invokeId);

			RaiseEventWhenProgressableCounterIncreased();

			Events.OnDtmUiFunctionStarted(this, DtmId, invokeId);
		}

		internal void OnDtmUiOpened(string invokeId)
		{
			var containsInvokeId = _openDtmUiFunctions.Contains(invokeId);
			Events.OnDtmUiFunctionOpened(this, DtmId, invokeId);
		}

		internal void OnDtmUiClosed(string invokeId)
		{
			// Removes one occurrence of the id; the leave check below then runs with the updated
			// count.
			if (_openDtmUiFunctions.Contains(invokeId))
			{
				_openDtmUiFunctions.Remove(invokeId);
			}

			Events.OnDtmUiFunctionClosed(this, DtmId, invokeId);
			RaiseEventWhenProgressableCounterDecreased();
		}

		/// <summary>
		/// Logs event originated from DTM to FDT.
		/// </summary>
		/// <param name="eventType">logging event type</param>
		/// <param name="message">message content</param>
		/// <param name="parameters">formating parameters</param>
		public void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
		{
			// Unlike the LogEvent override below, this reads DtmId and XmlParameterTag from
			// DtmData without a null check, so DtmData must be set first.
			var logEvent = new LogEvent
			               	{
			               		Type = eventType,
			               		DtmId = DtmId,
			               		DtmSystemGuiLabel = DtmData.XmlParameterTag,
			               		Message = message,
			               		Data = parameters
			               	};

			this.LogEvent(logEvent);
		}

		protected override void LogEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
		{
			// Tolerates a missing DtmData by leaving the DTM id and label unset, so messages can
			// be logged before data is attached.
			var logEvent = new LogEvent
			               	{
			               		DtmId = (DtmData != null) ? DtmData.DtmId : null,
			               		Type = eventType,
			               		Message = message,
			               		Data = parameters
			               	};

			if (DtmData != null)
			{
				logEvent.DtmSystemGuiLabel = DtmData.XmlParameterTag;
			}

			base.LogEvent(logEvent);
		}

        protected virtual void OnActiveProtocolsChanged(IEnumerable<BusCategory> activeProtocols)
        {
        }

		protected void CheckActiveStateChanged()
		{
			// Only a container that is now inactive raises the event; one that is still active
			// raises nothing.
			if (IsActive == false)
			{
				RaiseActiveStateChanged();
			}
		}

		private void RaiseEventWhenProgressableCounterIncreased()
		{
			// Enter is raised only when the combined total is exactly 1, that is, when it has just
			// gone up from 0; for example an operation starts (1, enter), then a UI opens (2, no
			// event).
			var progressableTasks = _progressOperationCounter + _openDtmUiFunctions.Count;
			if (progressableTasks == 1)
			{
				Events.OnDTMProgressablePeriodEnter(this, DtmId);
			}
		}

		private void RaiseEventWhenProgressableCounterDecreased()
		{
			var progressableTasks = _progressOperationCounter + _openDtmUiFunctions.Count;
			// Leave is raised when the combined total of operations and open UIs reaches 0,
			// closing the period that the matching enter opened.
			if (progressableTasks == 0)
			{
				Events.OnDTMProgressablePeriodLeave(this, DtmId);
			}
		}

		private void RaiseActiveStateChanged()
		{
			// Copied to a local so an unsubscribe between the null check and the call cannot leave
			// a null delegate to invoke.
			var handler = ActiveStateChanged;
			if (handler != null)
			{
				// IsActive is evaluated again here, so the argument shows the state at the moment
				// the event is raised.
				var args = new ActiveStateChangedArguments
					           {
						           DtmId = DtmId,
						           IsActive = IsActive
					           };

				handler(this, args);
			}
		}
	}
}
