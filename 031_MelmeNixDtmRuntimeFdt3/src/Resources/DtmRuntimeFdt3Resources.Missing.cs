/*
 * Adds internal string properties to the partial resource class. Each getter asks ResourceManager,
 * in resourceCulture, for the entry whose key is the same text as the property's name. The lookup
 * runs again on every read. Nothing is cached here, so a change of resourceCulture shows on the
 * next read.
 */
namespace MelmeNix.DtmRuntime.Fdt3.Resources {
    /// <summary>
    ///   Resources of the FDT 3 runtime that its files use but the resource class does not list; like the others,
    ///   their texts are not in this repository (the resource file holds each resource's own name).
    /// </summary>
    internal partial class DtmRuntimeFdt3Resources {
        
        /// <summary>
        /// The key literal is separate from the property name, so renaming the property leaves the
        /// lookup key unchanged; keep the two in step.
        /// </summary>
        internal static string ArgumentExceptionDtmSystemTagNotFoundFormat {
            get {
                // When resourceCulture is null, GetString uses the current thread's UI culture.
                return ResourceManager.GetString("ArgumentExceptionDtmSystemTagNotFoundFormat", resourceCulture);
            }
        }
        
        /// <summary>
        /// When the culture lacks this key, ResourceManager falls back through the parent cultures
        /// to the neutral resources.
        /// </summary>
        internal static string ArgumentExceptionNoDeviceAddressFoundFormat {
            get {
                // GetString returns null when no culture in the fallback chain holds the key.
                return ResourceManager.GetString("ArgumentExceptionNoDeviceAddressFoundFormat", resourceCulture);
            }
        }
        
        /// <summary>
        /// The lookup is case sensitive by default, so this key must match its resource entry
        /// letter for letter.
        /// </summary>
        internal static string CCommunicationChannelItemNotFoundInCommunicationChannels {
            get {
                return ResourceManager.GetString("CCommunicationChannelItemNotFoundInCommunicationChannels", resourceCulture);
            }
        }
        
        /// <summary>
        /// Like every property here, it is static and internal, so only code in this assembly can
        /// read it.
        /// </summary>
        internal static string DTMContainerFdt3ExceptionInvalidCancellationParameter {
            get {
                return ResourceManager.GetString("DTMContainerFdt3ExceptionInvalidCancellationParameter", resourceCulture);
            }
        }
        
        /// <summary>
        /// Each read does a fresh lookup, so code that uses a text many times can read it once and
        /// keep it.
        /// </summary>
        internal static string DTMException03 {
            get {
                return ResourceManager.GetString("DTMException03", resourceCulture);
            }
        }
        
        internal static string DTMProxy068 {
            get {
                return ResourceManager.GetString("DTMProxy068", resourceCulture);
            }
        }
        
        internal static string DTMProxy074 {
            get {
                return ResourceManager.GetString("DTMProxy074", resourceCulture);
            }
        }
        
        /// <summary>
        /// These three keys share a prefix but are separate entries, and each is looked up on its
        /// own.
        /// </summary>
        internal static string DTMStateMachine068 {
            get {
                return ResourceManager.GetString("DTMStateMachine068", resourceCulture);
            }
        }
        
        internal static string DTMStateMachine068WithActiveTransaction {
            get {
                return ResourceManager.GetString("DTMStateMachine068WithActiveTransaction", resourceCulture);
            }
        }
        
        internal static string DTMStateMachine068WithRunningCallbackJob {
            get {
                return ResourceManager.GetString("DTMStateMachine068WithRunningCallbackJob", resourceCulture);
            }
        }
        
        /// <summary>
        /// There is no setter, so callers cannot replace the text through this class.
        /// </summary>
        internal static string DtmExceptionGetCommChannelInfosFromDtmFailed {
            get {
                return ResourceManager.GetString("DtmExceptionGetCommChannelInfosFromDtmFailed", resourceCulture);
            }
        }
        
        /// <summary>
        /// The five keys that start with DtmFunctionSetDeviceAddressesResult are looked up
        /// separately, and none falls back to another.
        /// </summary>
        internal static string DtmFunctionSetDeviceAddressesResultCannotChangedFormat {
            get {
                return ResourceManager.GetString("DtmFunctionSetDeviceAddressesResultCannotChangedFormat", resourceCulture);
            }
        }
        
        internal static string DtmFunctionSetDeviceAddressesResultChangedFormat {
            get {
                return ResourceManager.GetString("DtmFunctionSetDeviceAddressesResultChangedFormat", resourceCulture);
            }
        }
        
        internal static string DtmFunctionSetDeviceAddressesResultCorruptOrNotAvailableFormat {
            get {
                return ResourceManager.GetString("DtmFunctionSetDeviceAddressesResultCorruptOrNotAvailableFormat", resourceCulture);
            }
        }
        
        internal static string DtmFunctionSetDeviceAddressesResultResetRequiredFormat {
            get {
                return ResourceManager.GetString("DtmFunctionSetDeviceAddressesResultResetRequiredFormat", resourceCulture);
            }
        }
        
        /// <summary>
        /// The string comes straight from ResourceManager; this class adds no formatting and no
        /// default value.
        /// </summary>
        internal static string DtmFunctionSetDeviceAddressesResultUnchangedFormat {
            get {
                return ResourceManager.GetString("DtmFunctionSetDeviceAddressesResultUnchangedFormat", resourceCulture);
            }
        }
        
        internal static string DtmManifestReaderExceptionOnDtmDispose {
            get {
                return ResourceManager.GetString("DtmManifestReaderExceptionOnDtmDispose", resourceCulture);
            }
        }
        
        /// <summary>
        /// An entry stored as an empty text comes back as an empty string, not as null.
        /// </summary>
        internal static string ErrorMessageFailedToLoadClrExtensionProxyAssembly {
            get {
                return ResourceManager.GetString("ErrorMessageFailedToLoadClrExtensionProxyAssembly", resourceCulture);
            }
        }
        
        internal static string ErrorMsgCheckMinimalFdtVersion {
            get {
                return ResourceManager.GetString("ErrorMsgCheckMinimalFdtVersion", resourceCulture);
            }
        }
        
        internal static string ErrorNoRuntimeInfosInFormatWriter {
            get {
                return ResourceManager.GetString("ErrorNoRuntimeInfosInFormatWriter", resourceCulture);
            }
        }
        
        internal static string Fdt2CatalogBuilderTypeProgressMessageFormat {
            get {
                return ResourceManager.GetString("Fdt2CatalogBuilderTypeProgressMessageFormat", resourceCulture);
            }
        }
        
        /// <summary>
        /// ResourceManager lookups are thread safe, so these getters can be read from any thread.
        /// </summary>
        internal static string IChildDtmEventsGeneralChildDataChangedCall {
            get {
                return ResourceManager.GetString("IChildDtmEventsGeneralChildDataChangedCall", resourceCulture);
            }
        }
        
        internal static string IDeviceDataEndReadIsCanceled {
            get {
                return ResourceManager.GetString("IDeviceDataEndReadIsCanceled", resourceCulture);
            }
        }
        
        /// <summary>
        /// The register and unregister texts have distinct keys, and neither getter is derived from
        /// the other.
        /// </summary>
        internal static string IDtmUiManagementRegisterUserInterfaceCall {
            get {
                return ResourceManager.GetString("IDtmUiManagementRegisterUserInterfaceCall", resourceCulture);
            }
        }
        
        internal static string IDtmUiManagementUnregisterUserInterfaceCall {
            get {
                return ResourceManager.GetString("IDtmUiManagementUnregisterUserInterfaceCall", resourceCulture);
            }
        }
        
        internal static string InformationDtmSetAddressSucceesfullForAllDTMs {
            get {
                return ResourceManager.GetString("InformationDtmSetAddressSucceesfullForAllDTMs", resourceCulture);
            }
        }
        
        /// <summary>
        /// The read and write success texts are separate entries with separate keys.
        /// </summary>
        internal static string LogEventSuccessEndReadDataFromDevice {
            get {
                return ResourceManager.GetString("LogEventSuccessEndReadDataFromDevice", resourceCulture);
            }
        }
        
        internal static string LogEventSuccessEndWriteDataToDevice {
            get {
                return ResourceManager.GetString("LogEventSuccessEndWriteDataToDevice", resourceCulture);
            }
        }
        
        /// <summary>
        /// ReadDeviceDataCancelled and ReadDeviceDataOperationFailed are different keys, so each
        /// needs its own entry.
        /// </summary>
        internal static string ReadDeviceDataCancelled {
            get {
                return ResourceManager.GetString("ReadDeviceDataCancelled", resourceCulture);
            }
        }
        
        internal static string ReadDeviceDataOperationFailed {
            get {
                // GetString throws MissingManifestResourceException when no usable resource set is
                // found at all, instead of returning null.
                return ResourceManager.GetString("ReadDeviceDataOperationFailed", resourceCulture);
            }
        }
    }
}
