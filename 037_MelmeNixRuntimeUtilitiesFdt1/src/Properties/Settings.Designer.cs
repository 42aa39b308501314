//------------------------------------------------------------------------------
// Settings class of Properties/Settings.settings (written in the form the settings designer generates).
//------------------------------------------------------------------------------

namespace MelmeNix.Runtime.Utilities.Fdt1.Properties
{
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.0.0.0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"<?xml version=""1.0"" encoding=""utf-8""?>")]
        public string XmlDeclaration
        {
            get { return ((string)(this["XmlDeclaration"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"http://www.w3.org/2001/XMLSchema-instance")]
        public string Namespace_W3_Xsi
        {
            get { return ((string)(this["Namespace_W3_Xsi"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"operationPhase")]
        public string Xsi_NoNamespaceSchemaLocation
        {
            get { return ((string)(this["Xsi_NoNamespaceSchemaLocation"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FDTOperationPhaseSchema.xml")]
        public string Namespace_Utilities
        {
            get { return ((string)(this["Namespace_Utilities"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FDTDataTypesSchema.xml")]
        public string Namespace_Fdt1CoreElements
        {
            get { return ((string)(this["Namespace_Fdt1CoreElements"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:DTMParameterSchema.xml")]
        public string Namespace_Fdt1DeviceData
        {
            get { return ((string)(this["Namespace_Fdt1DeviceData"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:DTMParameterSchema.xml")]
        public string Namespace_Fdt2CommChannelData
        {
            get { return ((string)(this["Namespace_Fdt2CommChannelData"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FDTDeviceCategorySchema.xml")]
        public string Namespace_Fdt2DeviceCategory
        {
            get { return ((string)(this["Namespace_Fdt2DeviceCategory"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FDTDeviceDataSchema.xml")]
        public string Namespace_Fdt2DeviceData
        {
            get { return ((string)(this["Namespace_Fdt2DeviceData"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FDTApplicationIdSchema.xml")]
        public string Namespace_FdtApi
        {
            get { return ((string)(this["Namespace_FdtApi"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:DTMInitSchema.xml")]
        public string Namespace_FdtDeviceInitialization
        {
            get { return ((string)(this["Namespace_FdtDeviceInitialization"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:TypeRequestSchema.xml")]
        public string Namespace_FdtDeviceTypeRequest
        {
            get { return ((string)(this["Namespace_FdtDeviceTypeRequest"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:DTMEnvironmentSchema.xml")]
        public string Namespace_FdtEnvironmentInformation
        {
            get { return ((string)(this["Namespace_FdtEnvironmentInformation"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FDTUserInformationSchema.xml")]
        public string Namespace_FdtUserInformation
        {
            get { return ((string)(this["Namespace_FdtUserInformation"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:DTMFunctionsSchema.xml")]
        public string Namespace_Function2
        {
            get { return ((string)(this["Namespace_Function2"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:DTMChannelFunctionsSchema.xml")]
        public string Namespace_Function3
        {
            get { return ((string)(this["Namespace_Function3"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:DTMFunctionCallSchema.xml")]
        public string Namespace_FunctionCall
        {
            get { return ((string)(this["Namespace_FunctionCall"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FDTCIPDTMParameterSchema.xml")]
        public string Namespace_Fdt1BusParameterCip
        {
            get { return ((string)(this["Namespace_Fdt1BusParameterCip"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FdtFFH1ManagementSchema.xml")]
        public string Namespace_Fdt1BusParameterFfh
        {
            get { return ((string)(this["Namespace_Fdt1BusParameterFfh"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FDTInterbusParameterSchema.xml")]
        public string Namespace_Fdt1BusParameterInterbus
        {
            get { return ((string)(this["Namespace_Fdt1BusParameterInterbus"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FDTModbusAddressSchema.xml")]
        public string Namespace_Fdt1BusParameterModbusRtu
        {
            get { return ((string)(this["Namespace_Fdt1BusParameterModbusRtu"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FDTModbusTCPAddressSchema.xml")]
        public string Namespace_Fdt1BusParameterModbusTcp
        {
            get { return ((string)(this["Namespace_Fdt1BusParameterModbusTcp"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FDTProfibusDTMParameterSchema.xml")]
        public string Namespace_Fdt1BusParameterProfiBusPsk
        {
            get { return ((string)(this["Namespace_Fdt1BusParameterProfiBusPsk"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"x-schema:FDTProfinetIOParameterSchema.xml")]
        public string Namespace_Fdt1BusParameterProfiNet
        {
            get { return ((string)(this["Namespace_Fdt1BusParameterProfiNet"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"string(*[local-name()='BusAddress']/@address)")]
        public string XmlInstanceTypeIecNamespace
        {
            get { return ((string)(this["XmlInstanceTypeIecNamespace"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"string(@busAddress)")]
        public string XmlInstanceTypeGenericNamespace
        {
            get { return ((string)(this["XmlInstanceTypeGenericNamespace"])); }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"")]
        public string NoAddress
        {
            get { return ((string)(this["NoAddress"])); }
        }
    }
}
