using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Xml;
using System.Xml.Schema;

using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1.Registration
{
    /// <summary>
    /// Provides an InfoReader frame for the control of an FDT1.2 conform device type manager for reading DTM information.
    /// </summary>
    internal class InfoReaderFrame : BaseAspectsFdt1,
        Ralronex.Fdt100.IFdtContainer,
        Ralronex.Fdt100.IDtmAuditTrailEvents,
        Ralronex.Fdt100.IDtmEvents,
        Ralronex.Fdt100.IDtmEvents2,
        Ralronex.Fdt100.IDtmRedundancyEvents,
        Ralronex.Fdt100.IDtmScanEvents,
        Ralronex.Fdt100.IDtmSingleDeviceDataAccessEvents,
        Ralronex.Fdt100.IDtmSingleInstanceDataAccessEvents,
        Ralronex.Fdt100.IFdtActiveX,
        Ralronex.Fdt100.IFdtActiveX2,
        Ralronex.Fdt100.IFdtBtmTopology,
        Ralronex.Fdt100.IFdtBulkData,
        Ralronex.Fdt100.IFdtDialog,
        Ralronex.Fdt100.IFdtTopology
    {
        private Action<object, string, string> dtmError;
        private string projectRelatedPath;

        public event Action<object, string, string> DtmError
        {
            add
            {
                Action<object, string, string> original;
                Action<object, string, string> combined;

                do
                {
                    // Lock-free add. Take the current list, build the combined list, and store it
                    // only if no other thread changed the field in the meantime. If another thread
                    // did, retry with the new value so neither subscription is lost.
                    original = dtmError;
                    combined = (Action<object, string, string>)Delegate.Combine(original, value);
                } while (Interlocked.CompareExchange(ref dtmError, combined, original) != original);
            }
            remove
            {
                Action<object, string, string> original;
                Action<object, string, string> combined;

                do
                {
                    // Lock-free remove, same retry pattern as add. Removing a handler that is not
                    // subscribed leaves the list as it was. Removing the last one sets the field
                    // to null.
                    original = dtmError;
                    combined = (Action<object, string, string>)Delegate.Remove(original, value);
                } while (Interlocked.CompareExchange(ref dtmError, combined, original) != original);
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="InfoReaderFrame" /> class.
        /// </summary>
        /// <param name="baseAspects">The container base aspects.</param>
        public InfoReaderFrame(IBaseAspects baseAspects)
            : base(baseAspects)
        { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="lockInfo">The lock information.</param>
        /// <returns>Always true.</returns>
        bool Ralronex.Fdt100.IFdtContainer.SaveRequest(string lockInfo)
        {
            // Always accepted with no action taken, so a plugin asking to save during registration
            // is not blocked.
            return true;
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="lockInfo">The lock information.</param>
        /// <returns>Always true.</returns>
        bool Ralronex.Fdt100.IFdtContainer.LockDataSet(string lockInfo)
        {
            // Locking always succeeds, because this frame keeps no data set that could conflict.
            return true;
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="lockInfo">The lock information.</param>
        /// <returns>Always true.</returns>
        bool Ralronex.Fdt100.IFdtContainer.UnlockDataSet(string lockInfo)
        {
            // Unlock always succeeds as well, even without a prior lock.
            return true;
        }

        /// <summary>
        /// Returns the path to an XML schema.
        /// </summary>
        /// <returns>Path to an XML schema.</returns>
        string Ralronex.Fdt100.IFdtContainer.GetXmlSchemaPath()
        {
            // Logged only at full logging level, since the plugin may ask for this path often.
            LogEvent(
                LogEventTypeEnum.FullLogging,
                DtmContainerResources.DTMContainerBase049);

            // The configured folder, which may have no trailing separator.
            string schemaPath = Settings.FdtXmlSchemaPath;

            // No configured path returns an empty string without logging an error, so the plugin
            // sees an empty schema path rather than a failure.
            if (string.IsNullOrEmpty(schemaPath))
            {
                return string.Empty;
            }

            try
            {
                // The returned path always ends in a directory separator, so the plugin can append
                // a file name directly. For example, "C:\Schemas" becomes "C:\Schemas\", and
                // "C:\Schemas\" is left as it is.
                if (!schemaPath.EndsWith(Path.DirectorySeparatorChar.ToString(CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase))
                {
                    schemaPath += Path.DirectorySeparatorChar;
                }

                return schemaPath;
            }
            catch (Exception ex)
            {
                // Any failure while building the path is logged with the exception message and
                // ends in an empty string. No exception reaches the plugin.
                LogEvent(
                    LogEventTypeEnum.Error,
                    DtmContainerResources.DTMContainerBase050 + DtmContainerResources.BlankString + ex.Message,
                    ex);
            }

            // Reached only after the catch block has logged.
            return string.Empty;
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="itemId">The item identifier.</param>
        /// <param name="value">The parameter value.</param>
        void Ralronex.Fdt100.IDtmEvents.OnParameterChanged(string itemId, string value) { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="tagOptionString">The tag option string.</param>
        /// <param name="errorMessage">The error message.</param>
        void Ralronex.Fdt100.IDtmEvents.OnErrorMessage(string tagOptionString, string errorMessage)
        {
            // Plugin error reports are raised as the DtmError event with this frame as sender, so
            // subscribers can relay them during registration.
            OnDtmError(this, tagOptionString, errorMessage);
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="commandId">The command identifier.</param>
        /// <param name="text">The flexible progress text.</param>
        /// <param name="position">The absolute progress position [0;100].</param>
        /// <param name="enableAbort">If the user is allowed to abort the communication processes.</param>
        void Ralronex.Fdt100.IDtmEvents.OnProgress(string commandId, string text, short position, bool enableAbort)
        {
            // Passes the report through unchanged. The base implementation does nothing, so only a
            // derived frame acts on progress.
            OnProgress(commandId, text, position, enableAbort);
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="deviceId">The device identifier.</param>
        /// <param name="result">The result.</param>
        void Ralronex.Fdt100.IDtmEvents.OnUploadFinished(string deviceId, bool result) { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="deviceId">The device identifier.</param>
        /// <param name="result">The result.</param>
        void Ralronex.Fdt100.IDtmEvents.OnDownloadFinished(string deviceId, bool result) { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="empty">The empty string</param>
        void Ralronex.Fdt100.IDtmEvents.OnApplicationClosed(string empty) { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="itemId">The item identifier.</param>
        void Ralronex.Fdt100.IDtmEvents.OnFunctionChanged(string itemId) { }

        /// <summary>
        ///  Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="itemId">The item identifier.</param>
        /// <param name="remoteTag">The tag of the other DTM.</param>
        void Ralronex.Fdt100.IDtmEvents.OnChannelFunctionChanged(string itemId, string remoteTag) { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="deviceId">The device identifier.</param>
        /// <param name="printInfo">The print information.</param>
        void Ralronex.Fdt100.IDtmEvents.OnPrint(string deviceId, string printInfo) { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="navigationInfo">The navigation information.</param>
        void Ralronex.Fdt100.IDtmEvents.OnNavigation(string navigationInfo) { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="deviceId">The device identifier.</param>
        /// <param name="online">The online state.</param>
        void Ralronex.Fdt100.IDtmEvents.OnOnlineStateChanged(string deviceId, bool online) { }

        /// <summary>
        /// Releases the preparations of the container.
        /// </summary>
        void Ralronex.Fdt100.IDtmEvents.OnPreparedToRelease(string reserved)
        {
            // The reserved argument is dropped. Derived frames hook release handling by overriding
            // the parameterless method.
            OnPreparedToRelease();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="channelId">The channel identifier.</param>
        void Ralronex.Fdt100.IDtmEvents.OnPreparedToReleaseCommunication(string channelId) { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="commandId">The command identifier.</param>
        /// <param name="result">If set to <c>true</c> [result].</param>
        void Ralronex.Fdt100.IDtmEvents.OnInvokedFunctionFinished(string commandId, bool result) { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="commandId">The command identifier.</param>
        /// <param name="name">The name.</param>
        void Ralronex.Fdt100.IDtmEvents.OnScanResponse(string commandId, string name) { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="commandId">The command identifier.</param>
        /// <param name="response">The scan response.</param>
        void Ralronex.Fdt100.IDtmScanEvents.OnScanHardwareResponse(string commandId, string response) { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="commandId">The command identifier.</param>
        /// <param name="result">The result.</param>
        void Ralronex.Fdt100.IDtmEvents2.OnStateChanged(string commandId, string result) { }

        /// <summary>
        /// Supported but not used by this container.
        /// </summary>
        /// <param name="itemId">Equal itemId as in BeginRelatedFunction</param>
        /// <param name="activeXContext">This parameter argument is “CONTROL” for a ActiveX-Control</param>
        /// <returns>Always an exception.</returns>
        bool Ralronex.Fdt100.IFdtActiveX.OpenActiveXControlRequest(string itemId, string activeXContext)
        {
            // Registration has no user interface to host controls, so every open or close request
            // fails with E_FAIL.
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported but not used by this container.
        /// </summary>
        /// <param name="itemId">The itemId of the control to be closed.</param>
        /// <returns>Always an exception.</returns>
        bool Ralronex.Fdt100.IFdtActiveX.CloseActiveXControlRequest(string itemId)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported but not used by this container.
        /// </summary>
        /// <param name="itemId">The unique (within the DTM) identifier of this ActiveX function.</param>
        /// <param name="activeXContext">Additional information for this ActiveX function. E.g. “
        /// HISTORY”.</param>
        /// <returns>Always an exception.</returns>
        bool Ralronex.Fdt100.IFdtActiveX2.OpenDialogActiveXControlRequest(string itemId, string activeXContext)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported but not used by this container.
        /// </summary>
        /// <param name="itemId">Unique (within the DTM) identifier of this ActiveX Function.</param>
        /// <param name="activeXContext">"CONTROL".</param>
        /// <returns>Always an exception.</returns>
        bool Ralronex.Fdt100.IFdtActiveX2.OpenChannelActiveXControlRequest(string itemId, string activeXContext)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported but not used by this container.
        /// </summary>
        /// <param name="itemId">Unique (within the DTM) identifier of this ActiveX Function.</param>
        /// <returns>Always an exception.</returns>
        bool Ralronex.Fdt100.IFdtActiveX2.CloseChannelActiveXControlRequest(string itemId)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported but not used by this container.
        /// </summary>
        /// <param name="itemId">The unique (within the DTM) identifier of this ActiveX Function .</param>
        /// <param name="activeXContext">“CONTROL”.</param>
        /// <returns>Always an exception.</returns>
        bool Ralronex.Fdt100.IFdtActiveX2.OpenDialogChannelActiveXControlRequest(string itemId, string activeXContext)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported but not used by this container.
        /// </summary>
        /// <param name="dialogSpecification">Description of dialog: Position, size or other behaviour.</param>
        /// <param name="contextString">Internal parameters of dialog.</param>
        /// <returns>Always an exception.</returns>
        string Ralronex.Fdt100.IFdtDialog.UserDialog(string dialogSpecification, string contextString)
        {
            // Dialogs are refused the same way, so the plugin cannot block registration waiting
            // for user input.
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Retrieves paths to project specific directories (DTM can write files here).
        /// </summary>
        /// <param name="directoryKey">The directory key.</param>
        /// <returns>
        /// The path to the specified directory.
        /// </returns>
        string Ralronex.Fdt100.IFdtBulkData.GetProjectRelatedPath(string directoryKey)
        {
            // This must run before Path.Combine. Otherwise projectRelatedPath could still be null
            // and Path.Combine would throw ArgumentNullException.
            CreateTemporaryDtmDirectory();

            // Project paths sit one level deeper than instance paths, in a "Project" subfolder of
            // the same temporary root. If directoryKey is rooted, Path.Combine returns
            // directoryKey itself and drops the temporary root.
            string path = Path.Combine(Path.Combine(projectRelatedPath, "Project"), directoryKey);
            Directory.CreateDirectory(path);
            return path;
        }

        /// <summary>
        /// Retrieves paths to instance specific directories (DTM can write files here).
        /// </summary>
        /// <param name="directoryKey">The directory key.</param>
        /// <returns>
        /// The path to the specified directory.
        /// </returns>
        string Ralronex.Fdt100.IFdtBulkData.GetInstanceRelatedPath(string directoryKey)
        {
            // Same lazy setup as for the project path, so it does not matter which of the two
            // calls comes first.
            CreateTemporaryDtmDirectory();

            // Instance paths go straight under the temporary root, next to the "Project"
            // subfolder. A key named "Project" therefore yields the same folder as the project
            // root.
            string path = Path.Combine(projectRelatedPath, directoryKey);
            Directory.CreateDirectory(path);
            return path;
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="deviceId">The device tag.</param>
        /// <returns>Always true.</returns>
        bool Ralronex.Fdt100.IDtmAuditTrailEvents.OnStartTransaction(string deviceId)
        {
            // Starting a transaction always succeeds, so audit-trail callbacks never stop the
            // plugin.
            return true;
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="deviceId">The device tag.</param>
        /// <param name="auditTrailData">Audit Trail data.</param>
        void Ralronex.Fdt100.IDtmAuditTrailEvents.OnAuditTrailEvent(string deviceId, string auditTrailData) { }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="deviceId">The device tag.</param>
        /// <returns>Always true.</returns>
        bool Ralronex.Fdt100.IDtmAuditTrailEvents.OnEndTransaction(string deviceId)
        {
            // Ending a transaction always succeeds, whether or not a transaction was started.
            return true;
        }

        /// <summary>
        /// Supported but not used by this container.
        /// </summary>
        /// <param name="docHandle">XML document handle.</param>
        /// <returns>The XML element with the bus master device.</returns>
        string Ralronex.Fdt100.IFdtTopology.GetParentNodes(string docHandle)
        {
            // Returns a topology with a single empty bus master node, so a plugin asking for
            // parents gets valid but empty data instead of an error.
            StringBuilder busMasterDevices = CreateTopologyElement(new[]
                {
                DeviceTypeManager.XmlElement.BusMasterDevice.TagName
                }, new[]
                {
                string.Empty
                });

            // An empty BusMasterDevice element follows the list and carries no attributes or
            // children.
            busMasterDevices.Append(DeviceTypeManager.XmlElement.BusMasterDevice.OpeningTag);
            busMasterDevices.Append(DeviceTypeManager.XmlElement.BusMasterDevice.ClosingTag);

            return busMasterDevices.ToString();
        }

        /// <summary>
        /// Supported but not used by this container.
        /// </summary>
        /// <param name="docHandle">XML document handle.</param>
        /// <returns>The XML element with the device.</returns>
        /// <param name="busMasterDeviceTag">The tag of the bus master device.</param>
        string Ralronex.Fdt100.IFdtTopology.GetChildNodes(string docHandle, string busMasterDeviceTag)
        {
            // The node list names BusMasterDevice, while the element appended below is Device.
            StringBuilder devices = CreateTopologyElement(new[]
                {
                DeviceTypeManager.XmlElement.BusMasterDevice.TagName
                }, new[]
                {
                string.Empty
                });

            // An empty Device element, so the plugin sees no child devices.
            devices.Append(DeviceTypeManager.XmlElement.Device.OpeningTag);
            devices.Append(DeviceTypeManager.XmlElement.Device.ClosingTag);

            return devices.ToString();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="docHandle">The XML document handle.</param>
        /// <param name="busMasterDeviceTag">The bus master device tag.</param>
        /// <returns>Always an exception.</returns>
        string Ralronex.Fdt100.IFdtTopology.CreateChild(string docHandle, string busMasterDeviceTag)
        {
            // Topology changes are refused with E_FAIL. The frame only reports empty topology data
            // and never holds real devices.
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="docHandle">The XML document handle.</param>
        /// <param name="deviceTag">The deletable device tag.</param>
        /// <returns>Always an exception.</returns>
        bool Ralronex.Fdt100.IFdtTopology.DeleteChild(string docHandle, string deviceTag)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="systemTag">The system tag.</param>
        /// <returns>Always an exception.</returns>
        Ralronex.Fdt100.IDtm Ralronex.Fdt100.IFdtTopology.GetDtmForSystemTag(string systemTag)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <returns>Always an exception.</returns>
        string Ralronex.Fdt100.IFdtTopology.GetDtmInfoList()
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="docHandle">The XML document handle.</param>
        /// <param name="deviceTag">The device tag</param>
        /// <returns>Always an exception.</returns>
        bool Ralronex.Fdt100.IFdtTopology.MoveChild(string docHandle, string deviceTag)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="systemTag">The system tag.</param>
        /// <returns>Always an exception.</returns>
        bool Ralronex.Fdt100.IFdtTopology.ReleaseDtmForSystemTag(string systemTag)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="deviceTag">The device tag.</param>
        /// <param name="channelTag">The channel tag.</param>
        /// <returns/>
        bool Ralronex.Fdt100.IDtmRedundancyEvents.OnAddedRedundantChild(string deviceTag, string channelTag)
        {
            // Redundancy notifications fail instead of being ignored, unlike the IDtmEvents
            // callbacks, which return quietly.
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="deviceTag">The device tag.</param>
        /// <param name="channelTag">The channel tag.</param>
        /// <returns/>
        bool Ralronex.Fdt100.IDtmRedundancyEvents.OnRemovedRedundantChild(string deviceTag, string channelTag)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="commandId">The command identifier.</param>
        /// <param name="deviceType">Type of the device.</param>
        void Ralronex.Fdt100.IDtmScanEvents.OnScanResponse(string commandId, string deviceType)
        {
            // This IDtmScanEvents variant throws, while IDtmEvents.OnScanResponse with the same
            // signature returns quietly.
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="deviceTag">The device tag.</param>
        void Ralronex.Fdt100.IDtmSingleInstanceDataAccessEvents.OnInstanceItemListChanged(string deviceTag)
        {
            // Data-access notifications fail with E_FAIL, so the plugin learns they are not
            // handled here.
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="commandId">The command identifier.</param>
        /// <param name="result">The success or failure flag.</param>
        void Ralronex.Fdt100.IDtmSingleDeviceDataAccessEvents.OnItemListResponse(string commandId, string result)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="deviceTag">The device tag.</param>
        void Ralronex.Fdt100.IDtmSingleDeviceDataAccessEvents.OnDeviceItemListChanged(string deviceTag)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="commandId">The command identifier.</param>
        /// <param name="itemValue">The item value.</param>
        void Ralronex.Fdt100.IDtmSingleDeviceDataAccessEvents.OnReadResponse(string commandId, string itemValue)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="commandId">The command identifier.</param>
        /// <param name="itemValue">The item value.</param>
        void Ralronex.Fdt100.IDtmSingleDeviceDataAccessEvents.OnWriteResponse(string commandId, string itemValue)
        {
            throw GetExceptionForHresult();
        }

        // IFdtBtmTopology

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="docHandle"></param>
        /// <returns>The XML element with the internal bus.</returns>
        string Ralronex.Fdt100.IFdtBtmTopology.GetParentNodes(string docHandle)
        {
            // Same empty bus master reply as the IFdtTopology version.
            StringBuilder busMasterDevices = CreateTopologyElement(new[]
                {
                DeviceTypeManager.XmlElement.BusMasterDevice.TagName
                }, new[]
                {
                string.Empty
                });

            busMasterDevices.Append(DeviceTypeManager.XmlElement.BusMasterDevice.OpeningTag);
            busMasterDevices.Append(DeviceTypeManager.XmlElement.BusMasterDevice.ClosingTag);

            return busMasterDevices.ToString();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="docHandle">Ignored parameter.</param>
        /// <param name="busMasterBtmTag">Ignored parameter.</param>
        /// <returns>The XML element with the internal bus.</returns>
        string Ralronex.Fdt100.IFdtBtmTopology.GetChildNodes(string docHandle, string busMasterBtmTag)
        {
            // Same shape as IFdtTopology.GetChildNodes. Both arguments are ignored.
            StringBuilder busMasters = CreateTopologyElement(new[]
                {
                DeviceTypeManager.XmlElement.BusMasterDevice.TagName
                }, new[]
                {
                string.Empty
                });

            busMasters.Append(DeviceTypeManager.XmlElement.Device.OpeningTag);
            busMasters.Append(DeviceTypeManager.XmlElement.Device.ClosingTag);

            return busMasters.ToString();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="docHandle">Ignored parameter.</param>
        /// <param name="busMasterBtmTag">Ignored parameter.</param>
        /// <returns>Always an exception.</returns>
        string Ralronex.Fdt100.IFdtBtmTopology.CreateChild(string docHandle, string busMasterBtmTag)
        {
            // BTM topology changes are refused just like device topology changes.
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="docHandle">Ignored parameter.</param>
        /// <param name="btmTag">Ignored parameter.</param>
        /// <returns>Always an exception.</returns>
        bool Ralronex.Fdt100.IFdtBtmTopology.DeleteChild(string docHandle, string btmTag)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="systemTag">Ignored parameter.</param>
        /// <returns>Always an exception.</returns>
        Ralronex.Fdt100.IBtm Ralronex.Fdt100.IFdtBtmTopology.GetBtmForSystemTag(string systemTag)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <returns>Always an exception.</returns>
        string Ralronex.Fdt100.IFdtBtmTopology.GetBtmInfoList()
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="docHandle">Ignored parameter.</param>
        /// <param name="btmTag">Ignored parameter.</param>
        /// <returns>Always an exception.</returns>
        bool Ralronex.Fdt100.IFdtBtmTopology.MoveChild(string docHandle, string btmTag)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>
        /// Supported by this container, but not used by the DTM.
        /// </summary>
        /// <param name="systemTag">The system tag.</param>
        /// <returns>Always an exception.</returns>
        bool Ralronex.Fdt100.IFdtBtmTopology.ReleaseBtmForSystemTag(string systemTag)
        {
            throw GetExceptionForHresult();
        }

        /// <summary>Called when [release].</summary>
        protected virtual void OnPreparedToRelease()
        {
        }

        /// <summary>Called when [progress].</summary>
        /// <param name="id">The identifier.</param>
        /// <param name="message">The message.</param>
        /// <param name="progress">The progress.</param>
        /// <param name="cancel">if set to <c>true</c> [cancel].</param>
        protected virtual void OnProgress(string id, string message, short progress, bool cancel)
        { }

        /// <summary>
        /// Ons the DTM error.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="tagOptionString">The tagOptionString.</param>
        /// <param name="errorMessage">The error message.</param>
        protected virtual void OnDtmError(object sender, string tagOptionString, string errorMessage)
        {
            // Copy the field to a local first. A concurrent remove could set the field to null
            // between the null check and the call.
            Action<object, string, string> handler = dtmError;
            if (handler != null)
            {
                // Handlers run on the calling thread, the plugin's callback thread. An exception
                // from a handler goes back to the plugin through OnErrorMessage.
                handler(sender, tagOptionString, errorMessage);
            }
        }

        /// <summary>
        /// Determines the path of the temporary DTM directory.
        /// </summary>
        private void CreateTemporaryDtmDirectory()
        {
            // Null and empty both count as not yet set. Every later call in the same instance
            // keeps the first path, so project and instance paths share the same root.
            if (string.IsNullOrEmpty(projectRelatedPath))
            {
                // The folder is created lazily on the first bulk-data request and reused after
                // that. One instance therefore hands out one folder under the user temp path. The
                // "B" format wraps the GUID in braces, so each instance gets a name no other
                // instance shares. Only the path string is built here; no directory is created on
                // disk.
                projectRelatedPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("B"));
            }
        }

        /// <summary>
        /// Gets the exception that <see cref="M:System.Runtime.InteropServices.Marshal.ThrowExceptionForHR(System.Int32)" /> would throw for E_FAIL.
        /// </summary>
        /// <returns>The exception object for E_FAIL.</returns>
        private static Exception GetExceptionForHresult()
        {
            // E_FAIL as a signed 32-bit value. The unchecked cast is needed because the literal is
            // above int.MaxValue and would not compile as a constant otherwise.
            const int errorCode = unchecked((int)0x80004005);

            // A fresh exception is created on each call, and nothing here throws it. The caller
            // throws it, so the plugin sees the call fail with E_FAIL.
            return Marshal.GetExceptionForHR(errorCode);
        }

        /// <summary>
        /// Creates an empty topology element.
        /// </summary>
        /// <param name="childNodeTags">The first child nodes.</param>
        /// <param name="predecessors">The predecessors of child nodes.</param>
        /// <returns>An empty topology element.</returns>
        private static StringBuilder CreateTopologyElement(
            string[] childNodeTags,
            string[] predecessors)
        {
            // The Topology element is opened here and is not closed in this method. The text ends
            // after the Topologies closing tag, and callers append the node element after it.
            StringBuilder newElement = new StringBuilder(DeviceTypeManager.XmlElement.Topology.OpeningTag);
            newElement.Append(DeviceTypeManager.XmlElement.Topologies.OpeningTag);
            // predecessors must have at least as many entries as childNodeTags; indices are
            // matched by position. An empty childNodeTags array gives an empty Topologies element.
            for (int i = 0; i < childNodeTags.Length; i++)
            {
                string childNodeTag = childNodeTags[i];
                string predecessor = predecessors[i];

                newElement.Append(DeviceTypeManager.XmlElement.NodeListItem.OpeningTag);
                // The predecessor attribute is written only for a non-empty predecessor. Every
                // caller here passes an empty string, so no attribute is written.
                if (!string.IsNullOrEmpty(predecessor))
                {
                    newElement.Append(DeviceTypeManager.XmlElement.NodeListItem.Attribute.PredecessorTag);
                    newElement.Append(predecessor);
                }

                // Closes the opening NodeListItem tag before the child tag name is written as its
                // content.
                newElement.Append(DeviceTypeManager.XmlElement.NodeListItem.Attribute.ClosingTag);
                newElement.Append(childNodeTag);
                newElement.Append(DeviceTypeManager.XmlElement.NodeListItem.ClosingTag);
            }

            return newElement.Append(DeviceTypeManager.XmlElement.Topologies.ClosingTag);
        }
    }
}
