using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Fdt;
using Fdt.Communication;
using Fdt.Scripting;
using Fdt.Dtm;
using System.Collections.Generic;
using Fdt.Frame;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Xml.Xsl;
using System.Xml.XPath;
using System.Globalization;
using Fdt.Diagnostic;
using Fdt.Exceptions;
using Fdt.Dtm.Network;
using Fdt.Dtm.IO;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Fdt1Runtime.Project;

namespace MelmeNix.Runtime
{
	internal partial class ApiSamples
	{
        internal interface IProjectNode
        {
            ITopologyNode TopologyNode { get; }
        }

        /// <summary>
        /// These statics are shared by every ApiSamples instance; each sample assumes they were
        /// assigned before it runs, and none of them checks for null.
        /// </summary>
        static ITopology _topology = null;
        static ITopologyImportProgress _topologyImportProgress = null;
        static ITopologyExportProgress _topologyExportProgress = null;
        static ICommChannelProxy _commChannelProxy = null;
        static DTMScanResultHandler _scanProgressCallback = null;
        static DTMScanResultHandler _scanFinishedCallback = null;
        static IRuntimeFrame _runtimeFrame = null;
        static ILogEventListener _logEventListener = null;
        static Fdt1CommChannelProxy _fdt1CommChannelProxy;

        IDTMCatalog _dtmCatalog = null;

        #region DocSample RemoveDTM
        public void RemoveDTM(string dtmNodeId, string parentNodeId)
        {
            // The result is treated as a read-only flag: removal goes ahead only when it is false.
            bool readOnlyTopo = _topology.ValidateRemoveDTM(dtmNodeId, parentNodeId);
            if (readOnlyTopo == false)
            {
                // Reached only after validation reported a writable topology for this node and
                // parent pair.
                _topology.RemoveDTM(dtmNodeId, parentNodeId, false);
            }
        } 
        #endregion

        #region DocSamples Import

        public void Import(IProjectNode node, string channelId, Fdt.Frame.ImportExport.TopologyImportExport importData)
        {
            // A null node gives a null parent id, which the import call receives as is.
            string parentId = node == null ? null : node.TopologyNode.NodeID;

            _topology.Import(_topologyImportProgress, importData, parentId, channelId, false);
        }

        #endregion

        #region DocSamples CustomImport
        public void CustomImport(IProjectNode node, string channelId, Fdt.Frame.ImportExport.TopologyImportExport importData)
        {
            string parentId = node == null ? null : node.TopologyNode.NodeID;

            ImportBehavior importBehavior = new ImportBehavior();
            // The only difference from Import is this behavior object, which asks that imported
            // DTMs are not started.
            importBehavior.NotStartDtm = true;
            _topology.Import(_topologyImportProgress, importData, parentId, channelId, false, importBehavior);
        }
        #endregion

        #region DocSamples Export

        public void Export(IProjectNode node)
        {
            // A null node passes a null node id to Export.
            string nodeId = node == null ? null : node.TopologyNode.NodeID;

            _topology.Export(_topologyExportProgress, nodeId, false);
        }

        #endregion

        #region Docsamples ExecuteScan
        public void ExecuteScan(IDTMListItem dtmListItem, Guid protocolId)
        {
            IDTMProxy dtm = dtmListItem.OpenDTM();
            ICommChannelProxyList list = dtm.CommChannels;
            // Only the first channel is used, so an empty
            // channel list throws here.
            _commChannelProxy = list[0];

            ScanRequest scanRequest = new ScanRequest(protocolId,
                ScanMode.frontend);


            // Both delegates are kept in static fields, so they stay referenced for as long as the
            // scan may call back.
            _scanFinishedCallback = new DTMScanResultHandler(EventsDTMScanFinished);
            _scanProgressCallback = new DTMScanResultHandler(EventsDTMScanProgress);

            _commChannelProxy.Scan(scanRequest, _scanProgressCallback, _scanFinishedCallback);
        }

        void EventsDTMScanProgress(Object sender, string dtmid, ScanResult result)
        {
            switch (result.ResultState)
            {
                case ScanResult.resultStateEnum.finished:
                    break;
                case ScanResult.resultStateEnum.inProgress:
                    break;
                case ScanResult.resultStateEnum.error:
                    break;
            }
        }

        void EventsDTMScanFinished(Object sender, string dtmid, ScanResult result)
        {

            // Error results are dropped without any report; FDT 1.2x and FDT 2 results need
            // different catalog queries.
            if (result.ResultState != ScanResult.resultStateEnum.error)
            {
                    if (result is Fdt12xScanResult)
                    {
                        Fdt12xScanResult fdt1ScanResult = result as Fdt12xScanResult;

                        // A null ident list ends the handler before any catalog query is made.
                        if (fdt1ScanResult.ScanIdentificationInfos == null)
                            return;

                        // One array of matches is collected per ident entry, in scan order; the
                        // list is not used after the loop.
                        List<MatchingDeviceResult[]> matchingDeviceResultsList
                            = new List<MatchingDeviceResult[]>();

                        for (int i = 0; i < fdt1ScanResult.ScanIdentificationInfos.Length; i++)
                        {
                            MatchingDeviceResult[] matches =
                                _dtmCatalog.DeviceTypesMatchingDeviceIdentQuery(
                                fdt1ScanResult.ScanIdentificationInfos[i], true);

                            // Add the matches for a scan ident info to a collection of
                            // matches
                            matchingDeviceResultsList.Add(matches);
                        }

                    }
                    else if (result is Fdt2ScanResult)
                    {
                        Fdt2ScanResult fdt2ScanResult = result as Fdt2ScanResult;

                        // An empty scan-info collection returns early, the FDT 2 counterpart of
                        // the null check above.
                        if (fdt2ScanResult.ScanInfos.Count == 0)
                            return;

                        List<MatchingDeviceResult[]> matchingDeviceResultsList
                            = new List<MatchingDeviceResult[]>();

                        foreach (DeviceScanInfo scanInfo in fdt2ScanResult.ScanInfos)
                        {
                            MatchingDeviceResult[] matches =
                                _dtmCatalog.DeviceTypesMatchingDeviceScanInfoQuery(scanInfo);

                            matchingDeviceResultsList.Add(matches);
                        }
                    }
            }
        }
        #endregion

        public DTMCatalogData.DeviceTypeInfoEntry[] DeviceTypeByProtocolQuery(BusCategory busCategory)
        {
            List<DTMCatalogData.DeviceTypeInfoEntry> supportedOrRequiredByType = new List<DTMCatalogData.DeviceTypeInfoEntry>();

            /* This sample code doesn't check for the versionstring or the vendorname */

            // create the filter expression
            Guid dtmProtocolId = busCategory.ProtocolId;
            // The filter compares against the Guid's default string form in single quotes, for
            // example ProtocolID = '<guid>'.
            string sFilter = "ProtocolID" + " = " + "'" + dtmProtocolId + "'";

            // perform the query
            DTMCatalogData.ProtocolEntry[] protocolEntries = _dtmCatalog.ProtocolQuery(sFilter, string.Empty);
            foreach (DTMCatalogData.ProtocolEntry protocolEntry in protocolEntries)
            {
                //depending on mode take the appropriate list
                DTMCatalogData.DeviceTypeInfoEntry[] deviceTypeInfoEntries = null;
                // Any category type other than required or supported leaves the list null, so that
                // entry adds nothing.
                switch (busCategory.CommunicationType)
                {
                    case BusCategory.CategoryType.required:
                        deviceTypeInfoEntries = protocolEntry.DevicesRequiringProtocol;
                        break;
                    case BusCategory.CategoryType.supported:
                        deviceTypeInfoEntries = protocolEntry.DevicesSupportingProtocol;
                        break;
                }
                if (deviceTypeInfoEntries != null)
                {
                    supportedOrRequiredByType.AddRange(deviceTypeInfoEntries);
                }

            }

            // An empty array, never null, is returned when no protocol entry matches.
            return supportedOrRequiredByType.ToArray();
        }

        #region example code for function execution
        public void ExecuteFunction(Fdt.Dtm.Functions.FunctionItem functionItem)
        {
            // An empty id means "nothing to run"; function types other than the two below are
            // ignored.
            string functionId = string.Empty;

            //execute ExecutableFunction
            if (functionItem is Fdt.Dtm.Functions.ExecutableFunction)
            {
                functionId = ((Fdt.Dtm.Functions.ExecutableFunction)functionItem).FunctionId.ToString(
                    CultureInfo.InvariantCulture);

            }
            //execute DocumentFunction (not currently supported in fdtINTERFACE)
            else if (functionItem is Fdt.Dtm.Functions.DocumentFunction)
            {
                // For document functions the path or URL string itself serves as the function id.
                functionId = ((Fdt.Dtm.Functions.DocumentFunction)functionItem).Document.PathOrUrl.OriginalString;
            }
            if (!String.IsNullOrEmpty(functionId))
            {
                ExecuteFunction(functionId);
            }
        }
        #endregion

        #region Doc Sample "DTMCatalog Update"
        /// <summary>
        /// Starts the dtm catalog update.
        /// </summary>
        private void StartDtmCatalogUpdate()
        {
            // The catalog is opened read-write because the Updated handler saves it back.
            _dtmCatalog = _runtimeFrame.GetDTMCatalog(DataAccessModeEnum.readwrite, _logEventListener);

            // register event handler for the Updated event
            _dtmCatalog.Events.Updated += new DTMCatalogUpdatedEventHandler(HandleUpdatedEvent);

            _dtmCatalog.Update();
        }

        /// <summary>
        /// Handles the updated event.
        /// </summary>
        /// <param name="sender">The sender object.</param>
        /// <param name="resultMessage">The result message.</param>
        private void HandleUpdatedEvent(object sender, string resultMessage)
        {
            // call the save method to save the DTM catalog data to the file
            _dtmCatalog.Save();
        } 
        #endregion

        #region DocSample ExecuteConfigurationFunction
        private void ExecuteConfigurationFunction(IDTMListItem dtmListItem)
        {
            IDTMProxy dtm = dtmListItem.OpenDTM();
            using (dtm)
            {
                // Checking the DTM supports a function of type UiFunction and getting the "Configuration" function.
                Fdt.Dtm.Functions.FunctionItem confFunction = null;
                foreach (Fdt.Dtm.Functions.FunctionItem functionItem in dtm.DTMFunctions.FunctionItems)
                {
                    if (functionItem is Fdt.Dtm.Functions.UiFunction)
                    {
                        // ApplicationId is nullable; the null check guards the .Value access
                        // below.
                        if (((Fdt.Dtm.Functions.UiFunction)functionItem).ApplicationId != null)
                        {
                            if (((Fdt.Dtm.Functions.UiFunction)functionItem).ApplicationId.Value
                                 == ApplicationId.configure)
                            {
                                confFunction = functionItem;
                                // Only the first UI function whose id is configure is taken.
                                break;
                            }
                        }
                    }
                }

                if (confFunction != null)
                {
                    // This runs inside the using block, so the DTM is still open while the
                    // function executes.
                    dtm.ExecuteFunction(confFunction);
                }
            }
        } 
        #endregion

        #region DocSample ExecuteFunction 
        private void ExecuteFunction(string functionId)
        {
            _fdt1CommChannelProxy.ExecuteFunction(functionId, false);
        } 
        #endregion

        #region DocSample "EventDisplayFilter":
        private void HandleDtmCatalogBeforeUpdatedEvent(object sender, FoundDtmDeviceTypesEventArgs args)
        {
            FoundDtmDeviceTypeInfo[] foundDtmDeviceTypeInfos = args.FoundDtmDeviceTypeInfos;

            foreach(FoundDtmDeviceTypeInfo foundDtmDeviceTypeInfo in foundDtmDeviceTypeInfos)
            {
                DTMCatalogData.DeviceTypeInfoEntry deviceTypeInfoEntry = foundDtmDeviceTypeInfo.DeviceTypeInfo;
                TypeInfoProvider typeInfoProvider = TypeInfoProvider.Create(deviceTypeInfoEntry);

                // sample filter to not display DeviceDTMs that contain a protocol other than PROFIBUS
                Guid profibusGuid = new Guid("036D1498-387B-11D4-86E1-00E0987270B9");

                BusCategory[] requiredProtocols = typeInfoProvider.RequiredProtocols;
                foreach (BusCategory requiredProtocol in requiredProtocols)
                {
                    // Any single protocol other than the one compared against removes the device
                    // type. The flag is only ever cleared, never set back to true.
                    if (requiredProtocol.ProtocolId.CompareTo(profibusGuid) != 0)
                    {
                        foundDtmDeviceTypeInfo.UseForDtmCatalogue = false;
                    }
                }

                BusCategory[] supportedProtocols = typeInfoProvider.SupportedProtocols;
                foreach (BusCategory supportedProtocol in supportedProtocols)
                {
                    if (supportedProtocol.ProtocolId.CompareTo(profibusGuid) != 0)
                    {
                        foundDtmDeviceTypeInfo.UseForDtmCatalogue = false;
                    }
                }
            }
        } 
        #endregion

        #region DocSample FoundDTM events:
        /* FoundDtmEventArgs Event Example used to create filter rules during DTM catalog update:
               the first rule is based on the Found event which is fired as soon as a DTM is found in the FDT
               container file structure. Every found DTM will be passed to this filter for evaluation.
               Please note that DTMs which were not evaluated (filtered) during the Found event will not be checked
               against filter rules for the Loaded event.
               In the second example, a rule for the loaded event is defined: the frame bootstraps a
               DTM to obtain loaded event argument data by using its own internal mechanisms. This
               information is then passed to this filter for evaluation.
           */
        /// <summary>
        /// Handles the dtm catalog found dtm event.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args">The <see cref="FoundDtmEventArgs"/> instance containing the event data.</param>
        private void HandleDtmCatalogFoundDtmEvent(object sender, FoundDtmEventArgs args)
        {
            // The cast below holds only for FDT 1.x arguments. Every other version is excluded
            // outright.
            if (args.MajorFdtVersion == 1)
            {
                // obtain the event args that apply to FDT 1.2x DTMS
                FoundFdt12xDtmEventArgs fdt1EventArgs = (FoundFdt12xDtmEventArgs)args;

                // sample filter rule that only uses DTMs whose ProgID starts with the vendor prefix
                args.UseForDTMCatalogue =
                    (fdt1EventArgs.ProgID.StartsWith("SampleVendor"));
            }
            else
            {
                // choose not to use one if the DTMs if it is not FDT 1.2x
                args.UseForDTMCatalogue = false;
            }
        }

        /// <summary>
        /// Filter rule defined for the DTM Catalog Found DTM Loaded event.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args">The <see cref="FoundDtmLoadedEventArgs"/> instance containing the event data.</param>
        private void HandleDtmCatalogFoundDtmLoadedEvent(object sender, FoundDtmLoadedEventArgs args)
        {
            if (args.MajorFdtVersion == 1)
            {
                FoundFdt12xDtmLoadedEventArgs fdt1EventArgs = (FoundFdt12xDtmLoadedEventArgs)args;

                // only use DTMs that implement the private interface
                args.UseForDTMCatalogue = fdt1EventArgs.FDTDTM is IPrivateInterface;
            }
            else
            {
                args.UseForDTMCatalogue = false;
            }
        } 
        #endregion
        #region DocSample GetTypeInfoFromFdt12xDeviceTypeInfoEntry
        internal static Fdt.Dtm.TypeInfo GetTypeInfoFromFdt12xDeviceTypeInfoEntry(DTMCatalogData.DeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            Fdt.Dtm.TypeInfo typeInfo = null;

            TypeInfoProvider typeInfoProvider = TypeInfoProvider.Create(deviceTypeInfoEntry);
            
            // A provider of any other kind makes the method return null rather than throw.
            Fdt12xTypeInfoProvider fdt2TypeInfo = typeInfoProvider as Fdt12xTypeInfoProvider;
            
            if (fdt2TypeInfo != null)
            {
                // create the type info depending on the type of the DTM
                switch (fdt2TypeInfo.DTMType)
                {
                    case DtmCategory.deviceDtm:
                    case DtmCategory.gatewayDtm:
                    case DtmCategory.hostDtm:
                    case DtmCategory.repeaterDtm:
                        // Device, gateway, host and repeater DTMs all map to DeviceTypeInfo, each
                        // with exactly one classification.
                        typeInfo = new DeviceTypeInfo();

                        DTMClassification dtmClassification = fdt2TypeInfo.Classification;
                        DeviceClassification.ClassificationId? classification =
                            EnumConverter.ConvertDtmClassificationtoClassificationId(dtmClassification);

                        ((DeviceTypeInfo)typeInfo).DeviceClassifications = new Fdt.FdtList<Fdt.Dtm.DeviceClassification>();

                        // A classification that cannot be converted is recorded as Other, so the
                        // list is never empty.
                        if (classification != null)
                        {
                            ((DeviceTypeInfo)typeInfo).DeviceClassifications.Add(new DeviceClassification((DeviceClassification.ClassificationId)classification));
                        }
                        else
                        {
                            ((DeviceTypeInfo)typeInfo).DeviceClassifications.Add(new DeviceClassification(DeviceClassification.ClassificationId.Other));
                        }
                        break;

                    case DtmCategory.blockDtm:
                        typeInfo = new BlockTypeInfo();
                        break;

                    case DtmCategory.moduleDtm:
                        typeInfo = new ModuleTypeInfo();
                        break;
                    default:
                        // Categories outside the cases listed above throw instead of returning a
                        // partial type info.
                        throw new NotSupportedException("Only DeviceDTM, BlockDTM, ModuleDTM are supported at present.");
                }

                // Setting name, manufacturer and revision attributes
                typeInfo.ProductName = fdt2TypeInfo.Name;
                typeInfo.ProductManufacturerName = fdt2TypeInfo.Vendor;
                typeInfo.ProductRevision = fdt2TypeInfo.Version;

                // Setting the bus categories
                typeInfo.BusCategories = new Fdt.FdtList<Fdt.BusCategory>();
                // RequiredProtocols may be null and is checked; SupportedProtocols is iterated
                // without a check.
                if (fdt2TypeInfo.RequiredProtocols != null)
                {
                    foreach (Fdt.BusCategory busCategory in fdt2TypeInfo.RequiredProtocols)
                    {
                        typeInfo.BusCategories.Add(busCategory);
                    }
                }
                foreach (Fdt.BusCategory busCategory in fdt2TypeInfo.SupportedProtocols)
                {
                    typeInfo.BusCategories.Add(busCategory);
                }

                // Set dataset format and id
                typeInfo.DatasetFormats = new DatasetFormats
                {
                    Used = new DatasetFormat(Guid.NewGuid())
                };

                typeInfo.Id = fdt2TypeInfo.ID;
            }
            return typeInfo;
        }
        #endregion

        private class FoundDtmEventArgsExampleCode
        {
            /// <summary>
            /// Handles the dtm catalog found dtm event.
            /// </summary>
            /// <param name="sender">The sender.</param>
            /// <param name="args">The <see cref="FoundDtmEventArgs"/> instance containing the event data.</param>
            private void HandleDtmCatalogFoundDtmEvent(object sender, FoundDtmEventArgs args)
            {
                if (args.MajorFdtVersion == 1)
                {
                    FoundFdt12xDtmEventArgs fdt1EventArgs = (FoundFdt12xDtmEventArgs)args;

                    // sample filter rule that does not use .NET CLR2 DTMs
                    args.UseForDTMCatalogue = !fdt1EventArgs.IsDotNetClr2Dtm;
                }
            }

            /// <summary>
            /// Filter rule defined for the DTM Catalog Found DTM Loaded event.
            /// </summary>
            /// <param name="sender">The sender.</param>
            /// <param name="args">The <see cref="FoundDtmLoadedEventArgs"/> instance containing the event data.</param>
            private void HandleDtmCatalogFoundDtmLoadedEvent(object sender, FoundDtmLoadedEventArgs args)
            {
                if (args.MajorFdtVersion == 1)
                {
                    FoundFdt12xDtmLoadedEventArgs fdt1EventArgs = (FoundFdt12xDtmLoadedEventArgs)args;

                    // only use DTMs whose ProgID starts with the vendor prefix
                    args.UseForDTMCatalogue = fdt1EventArgs.ProgID.StartsWith("SampleVendor");
                }
                else
                {
                    args.UseForDTMCatalogue = false;
                }
            }

            private void ExecuteConfigurationFunction(IDTMListItem dtmListItem)
            {
                Fdt1DtmProxy dtm = (Fdt1DtmProxy)dtmListItem.OpenDTM();
                using (dtm)
                {
                    // The function is invoked by its numeric string id through the FDT 1 proxy
                    // cast; the cast throws for any other proxy type.
                    dtm.ExecuteFunction("2", true);
                }
            }
        }
    }
}
