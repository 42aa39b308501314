/*
 * Connects an FDT1 communication channel COM object to the runtime's topology handling. Derived
 * classes supply the DTM id, the GUI label, the primary-protocol check and the logging, and they
 * call InitializeCommunicationChannel to store the channel and work out its bus protocols.
 * Topology validation and change notifications go to the channel only when it also implements
 * IFdtChannelSubTopology. Before an added child is validated, any matching protocols are pushed to
 * the parent DTM container as its active protocols. Dispose, or the finalizer if Dispose was never
 * called, releases the COM object and raises Disposed.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

using Ralronex.Fdt100;
using MelmeNix.DtmInterop;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt1
{
   /// <summary>
   /// FDT1 specific base class for <see cref="ICommChannelContainer" /> implementations.
   /// </summary>
   internal abstract class CommChannelContainerFdt1 : BaseAspectsFdt1, ICommChannelContainerFdt1
   {
      #region Member Variables

      /// <summary>
      /// Holds the commChannelName given to the constructor. In this class it only fills the
      /// placeholder in the topology trace messages.
      /// </summary>
      protected readonly string ChannelId;
      /// <summary>
      /// Stays null until InitializeCommunicationChannel runs, and is set back to null by Dispose.
      /// While it is null, GetFdtChannelSubTopology's type test fails, so topology calls throw
      /// DTMFunctionNotSupportedException.
      /// </summary>
      private IFdtCommunication _fdtCommunicationChannel;
      /// <summary>
      /// Backing delegate for the Disposed event. The add and remove accessors update it without a
      /// lock, and Dispose invokes it.
      /// </summary>
      private CommChannelContainerDisposed _eventCommChannelContainerDisposed;

      #endregion

      #region Construction/Destruction

      protected CommChannelContainerFdt1(IBaseAspects coreBaseAspects, string commChannelName)
         : base(coreBaseAspects)
      {
         ChannelId = commChannelName;
      }

      /// <summary>
      /// Runs only when Dispose() was not called, because Dispose() suppresses finalization.
      /// Exceptions are swallowed because an exception escaping a finalizer would end the process.
      /// </summary>
      ~CommChannelContainerFdt1()
      {
         try
         {
            Dispose(false);
         }
         catch (Exception)
         {
            // !!! IGNORED !!!
         }
      }

      #endregion

      #region ICommChannelContainer Members

      /// <summary>
      /// The event that is raised when this <see cref="ICommChannelContainer" /> is disposed.
      /// </summary>
      public event CommChannelContainerDisposed Disposed
      {
         add
         {
            CommChannelContainerDisposed startValue = _eventCommChannelContainerDisposed, testValue, newValue;
            // Builds a new combined delegate from a snapshot of the field. CompareExchange
            // installs it only if the field still holds that snapshot. If another thread changed
            // the field in the meantime, CompareExchange returns the newer value and the loop
            // retries with it, so no concurrent subscription is lost.
            do
            {
               testValue = startValue;
               newValue = (CommChannelContainerDisposed)Delegate.Combine(testValue, value);
               startValue = System.Threading.Interlocked.CompareExchange(
                  ref _eventCommChannelContainerDisposed,
                  newValue,
                  testValue);
            } while (startValue != testValue);
         }
         remove
         {
            CommChannelContainerDisposed startValue = _eventCommChannelContainerDisposed, testValue, newValue;
            // Works the same way as add. When the last handler is removed, Delegate.Remove yields
            // null, the field becomes null, and the null-conditional invoke in Dispose then does
            // nothing.
            do
            {
               testValue = startValue;
               newValue = (CommChannelContainerDisposed)Delegate.Remove(testValue, value);
               startValue = System.Threading.Interlocked.CompareExchange(
                  ref _eventCommChannelContainerDisposed,
                  newValue,
                  testValue);
            } while (startValue != testValue);
         }
      }

      public string DtmId => GetDtmId();

      public string DtmSystemGuiLabel => GetDtmSystemGuiLabel();

      /// <summary>
      /// Returns false both before InitializeCommunicationChannel has set the collection (null) and
      /// when the channel reported no protocols at all.
      /// </summary>
      public bool HasSupportedProtocol
      {
         get
         {
            IReadOnlyCollection<BusProtocol> supportedProtocols = SupportedProtocols;
            return supportedProtocols != null && supportedProtocols.Any();
         }
      }

      private IReadOnlyCollection<BusProtocol> _supportedProtocols;

      public IReadOnlyCollection<BusProtocol> SupportedProtocols => _supportedProtocols;

      /// <summary>
      /// Called only from InitializeCommunicationChannel, so the collection is fixed once the
      /// channel is set up.
      /// </summary>
      private void SetSupportedProtocols(IReadOnlyCollection<BusProtocol> supportedProtocols)
      {
         _supportedProtocols = supportedProtocols;
      }

      public IFdtCommunication Fdt1CommunicationChannel => _fdtCommunicationChannel;

      /// <summary>
      /// The checks run in this order: the derived primary-protocol check, then the topology
      /// lookup, then protocol compatibility and the channel's own check. The topology lookup sits
      /// outside the try, so a channel without IFdtChannelSubTopology throws to the caller instead
      /// of returning false. Exceptions from the compatibility step or from the channel are logged
      /// and turned into false.
      /// </summary>
      public bool ValidateAddChild(Guid parentId, Guid childId)
      {
         if (!ValidatePrimaryProtocol(parentId))
         {
            return false;
         }

         IFdtChannelSubTopology fdtChannelSubTopology = GetFdtChannelSubTopology();

         string log = string.Format(
            CultureInfo.InvariantCulture,
            Resources.TopologyResources.Topology022,
            ChannelId);
         LogChannelEvent(LogEventTypeEnum.TraceInformation, log);

         bool result;
         try
         {
            // Runs before the channel is asked, so the parent DTM's active protocols are already
            // set when the channel validates. Any exception thrown here also makes the method
            // return false through the catch below.
            EnsureFdtDataLinkLayerCompatibility(parentId);

            // The channel interface takes the parent GUID as a string, so the GUID goes through
            // GuidConverter.
            result = fdtChannelSubTopology.ValidateAddChild(GuidConverter.GuidToString(parentId));
         }
         catch (Exception e)
         {
            log = Resources.TopologyResources.Topology003
                  + Resources.TopologyResources.TopologySeperator
                  + e.Message;
            LogChannelEvent(LogEventTypeEnum.TraceInformation, log);
            return false;
         }

         if (!result)
         {
            log = Resources.TopologyResources.Topology003
                  + Resources.TopologyResources.TopologySeperator
                  + Resources.TopologyResources.Topology023;
            LogChannelEvent(LogEventTypeEnum.TraceInformation, log);
            return false;
         }

         return true;
      }

      /// <summary>
      /// Two levels of handling apply. Exceptions from the channel's own check become false.
      /// Exceptions from the topology lookup or the logging are wrapped by the outer catch into a
      /// RuntimeFrameException carrying the Topology031 message. A false result from the channel is
      /// logged but returned unchanged.
      /// </summary>
      public bool ValidateRemoveChild(Guid parentId)
      {
         try
         {
            IFdtChannelSubTopology fdtChannelSubTopology = GetFdtChannelSubTopology();

            string log = string.Format(
               CultureInfo.InvariantCulture,
               Resources.TopologyResources.Topology024,
               ChannelId);
            LogChannelEvent(LogEventTypeEnum.TraceInformation, log);

            bool result;
            try
            {
               result = fdtChannelSubTopology.ValidateRemoveChild(GuidConverter.GuidToString(parentId));
            }
            catch (Exception e)
            {
               log = Resources.TopologyResources.Topology031
                     + Resources.TopologyResources.TopologySeperator
                     + e.Message;
               LogChannelEvent(LogEventTypeEnum.TraceInformation, log);
               return false;
            }

            if (!result)
            {
               log = Resources.TopologyResources.Topology031
                     + Resources.TopologyResources.TopologySeperator
                     + Resources.TopologyResources.Topology025;
               LogChannelEvent(LogEventTypeEnum.TraceInformation, log);
            }

            return result;
         }
         catch (Exception e)
         {
            throw RuntimeFrameException.GetCausalException(
               this,
               Resources.TopologyResources.Topology031,
               e);
         }
      }

      /// <summary>
      /// Always allows repositioning; the channel is not consulted.
      /// </summary>
      public bool ValidateRepositionChild(Guid parentId, Guid childId)
      {
         return true;
      }

      /// <summary>
      /// The topology lookup sits outside the try, so a channel that does not support sub-topology
      /// still throws. Only failures of the logging and of the channel's notification are ignored.
      /// </summary>
      public void OnChildAdded(Guid parentId, Guid childId)
      {
         IFdtChannelSubTopology fdtChannelSubTopology = GetFdtChannelSubTopology();

         try
         {
            string log = string.Format(
               CultureInfo.InvariantCulture,
               Resources.TopologyResources.Topology016,
               ChannelId);
            LogChannelEvent(LogEventTypeEnum.TraceInformation, log);

            fdtChannelSubTopology.OnAddChild(GuidConverter.GuidToString(parentId));
         }
         catch (Exception)
         {
            // !!! IGNORED !!!
         }
      }

      public void OnChildRemoved(Guid parentId)
      {
         IFdtChannelSubTopology fdtChannelSubTopology = GetFdtChannelSubTopology();

         // The object returned by HideDtmTemporarily for parentId is disposed when this using
         // block ends. Its effect therefore covers only the log entry and the OnRemoveChild
         // notification.
         using (IocContainer.Resolve<IDtmRuntimeTopology>().HideDtmTemporarily(parentId))
         {
            string log = string.Format(
               CultureInfo.InvariantCulture,
               Resources.TopologyResources.Topology021,
               ChannelId);
            LogChannelEvent(LogEventTypeEnum.TraceInformation, log);

            try
            {
               fdtChannelSubTopology.OnRemoveChild(GuidConverter.GuidToString(parentId));
            }
            catch (Exception)
            {
               // !!! IGNORED !!!
            }
         }
      }

      public void OnChildRepositioned(Guid parentId, Guid childId)
      {
         // nothing to do
      }

      /// <summary>
      /// Passes true so that the managed path runs. Suppressing finalization stops the finalizer
      /// from releasing the channel and raising Disposed a second time.
      /// </summary>
      public void Dispose()
      {
         Dispose(true);
         GC.SuppressFinalize(this);
      }

      #endregion

      #region common members

      /// <summary>
      /// The field is assigned before the protocols are computed, because GetBusProtocols reads the
      /// channel. If reading the protocols fails, the COM object is released and the error is
      /// rethrown as a DTMException with the original as inner exception.
      /// </summary>
      protected void InitializeCommunicationChannel(IFdtCommunication fdtCommunication)
      {
         _fdtCommunicationChannel = fdtCommunication;
         try
         {
            SetSupportedProtocols(GetBusProtocols(_fdtCommunicationChannel));
         }
         catch (Exception e)
         {
            ComObjectHelper.ReleaseComObject(_fdtCommunicationChannel);
            throw new DTMException(this, DtmId, Resources.CommChannelContainerResources.CommChannelContainer015, e);
         }
      }

      /// <summary>
      /// The call from Dispose() (true) releases the channel only when it is not null. The
      /// finalizer call (false) releases it without that check. In both cases the field is cleared
      /// and Disposed is raised, on the finalizer thread as well.
      /// </summary>
      protected virtual void Dispose(bool isCalledByApp)
      {
         if (isCalledByApp)
         {
            if (_fdtCommunicationChannel != null)
            {
               ComObjectHelper.ReleaseComObject(_fdtCommunicationChannel);
               _fdtCommunicationChannel = null;
            }
         }
         else
         {
            ComObjectHelper.ReleaseComObject(_fdtCommunicationChannel);
            _fdtCommunicationChannel = null;
         }

         // Raise the disposed event
         _eventCommChannelContainerDisposed?.Invoke(this);
      }

      protected abstract string GetDtmId();

      protected abstract string GetDtmSystemGuiLabel();

      /// <summary>
      /// The pattern test fails for a null channel as well as for a channel that lacks the
      /// interface; both cases throw the same exception.
      /// </summary>
      private IFdtChannelSubTopology GetFdtChannelSubTopology()
      {
         if (Fdt1CommunicationChannel is IFdtChannelSubTopology fdtChannelSubTopology)
            return fdtChannelSubTopology;

         throw new DTMFunctionNotSupportedException(this, DtmId, Resources.TopologyResources.Topology015);
      }

      protected abstract bool ValidatePrimaryProtocol(Guid parentId);

      protected abstract void LogChannelEvent(LogEventTypeEnum logEventType, string logMessage, params object[] args);

      /// <summary>
      /// When HART Basic and FSK interoperability is on and the channel reports either HART
      /// variant, the missing one is added. For example, a report of {HartFsk} becomes {HartFsk,
      /// HartBasic}, while {HartBasic, HartFsk} stays unchanged. With interoperability off, or with
      /// no HART variant reported, the list comes back as reported.
      /// </summary>
      private IReadOnlyCollection<BusProtocol> GetBusProtocols(IFdtCommunication fdtCommunication)
      {
         List<BusProtocol> freeBusProtocols = fdtCommunication.GetSupportedProtocols()
                                                              .GetBusProtocolsAs()
                                                              .ToList();

         if (!BaseAspects.HartBasicAndFskInteroperabilityEnabled)
         {
            return freeBusProtocols;
         }

         if (freeBusProtocols.Any(busProtocol => busProtocol.IsHartBasicOrFsk()))
         {
            if (!freeBusProtocols.Any(busProtocol => busProtocol.IsHartBasic()))
            {
               freeBusProtocols.Add(new BusProtocol(HartOperations.HartBasic, HartOperations.HartBasicName));
            }

            if (!freeBusProtocols.Any(busProtocol => busProtocol.IsHartFsk()))
            {
               freeBusProtocols.Add(new BusProtocol(HartOperations.HartFsk, HartOperations.HartFskName));
            }
         }

         return freeBusProtocols;
      }

      #endregion

      /// <summary>
      /// Parents whose FDT major version is 1 or lower need nothing done here. For newer parents,
      /// protocols that match this channel, the parent type's required protocols and the
      /// transformer manager are set on the parent DTM container as its active protocols.
      /// </summary>
      private void EnsureFdtDataLinkLayerCompatibility(Guid parentId)
      {
         IDtmRuntimeDtmList volatileDtmRuntimeDtmList = IocContainer.Resolve<IDtmRuntimeDtmList>();
         if (volatileDtmRuntimeDtmList.GetFdtMajorVersion(parentId) <= 1)
         {
            return;
         }

         IDTMListItem parentDtmItem = volatileDtmRuntimeDtmList[parentId];
         // Despite the variable name, these are the RequiredProtocols from the parent DTM's type
         // info.
         IReadOnlyCollection<BusProtocol> childSupportedProtocols = parentDtmItem.DTMTypeInfo.RequiredProtocols;
         IReadOnlyCollection<BusProtocol> parentSupportedProtocols = IocContainer.Resolve<IFdtTransformerManager>()
                                                                         .SupportedProtocols;
         // Narrows the channel's SupportedProtocols by two GetMatches passes: first against the
         // parent's required protocols, then against the transformer manager's protocols.
         IReadOnlyCollection<BusProtocol> matchingProtocols =
            Fdt3DatatypeHelper.GetMatches(
               Fdt3DatatypeHelper.GetMatches(
                  SupportedProtocols,
                  childSupportedProtocols),
               parentSupportedProtocols);

         // A fallback used only when interoperability is on and nothing matched. If the channel
         // offers HART Basic, the required FSK entries are taken, and the other way round. For
         // example, channel {HartBasic} with required {HartFsk} gives {HartFsk}. This fallback is
         // not filtered by the transformer manager's protocols.
         if (BaseAspects.HartBasicAndFskInteroperabilityEnabled && !matchingProtocols.Any())
         {
            if (SupportedProtocols.Any(busProtocol => busProtocol.IsHartBasic()))
            {
               matchingProtocols = childSupportedProtocols.Where(busProtocol => busProtocol.IsHartFsk())
                                                          .ToList();
            }
            else if (SupportedProtocols.Any(busProtocol => busProtocol.IsHartFsk()))
            {
               matchingProtocols = childSupportedProtocols.Where(busProtocol => busProtocol.IsHartBasic())
                                                          .ToList();
            }
         }

         // No match is not an error. The method returns without touching the container, and
         // validation goes on.
         if (!matchingProtocols.Any())
         {
            return;
         }

         // The container holder is disposed as soon as the active protocols have been set.
         using (DtmContainerHolder dtmContainerHolder =
                IocContainer.Resolve<IDtmContainerManager>().TryGetDtmContainer(parentId))
         {
            IDtmContainer parentDtmContainer = dtmContainerHolder.DtmContainer;
            // IDtmContainer converts to IDtmActiveProtocolsService by plain assignment, so the
            // container itself receives the protocols.
            IDtmActiveProtocolsService activeProtocolsService = parentDtmContainer;
            activeProtocolsService.SetActiveProtocolsToDtm(matchingProtocols);
         }
      }
   }
}
