namespace MelmeNix.Runtime {
	using System;


	public partial class DTMCatalogDataset : global::System.Data.DataSet {
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void UiManifestRowChangeEventHandler(object sender, UiManifestRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void DTMInfoRowChangeEventHandler(object sender, DTMInfoRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void DTMModificationFlagRowChangeEventHandler(object sender, DTMModificationFlagRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void DTMTypeRowChangeEventHandler(object sender, DTMTypeRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void DTMVendorRowChangeEventHandler(object sender, DTMVendorRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void DataSetFormatRowChangeEventHandler(object sender, DataSetFormatRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void DeviceClassificationRowChangeEventHandler(object sender, DeviceClassificationRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void DeviceIdentificationRowChangeEventHandler(object sender, DeviceIdentificationRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void DeviceTypeRowChangeEventHandler(object sender, DeviceTypeRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void DeviceVendorRowChangeEventHandler(object sender, DeviceVendorRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void FdtVersionRowChangeEventHandler(object sender, FdtVersionRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void LanguagesRowChangeEventHandler(object sender, LanguagesRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void ProtocolRowChangeEventHandler(object sender, ProtocolRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void RequiredProtocolsRowChangeEventHandler(object sender, RequiredProtocolsRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void SupportedDataSetFormatsRowChangeEventHandler(object sender, SupportedDataSetFormatsRowChangeEvent e);
		
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
		public delegate void SupportedProtocolsRowChangeEventHandler(object sender, SupportedProtocolsRowChangeEvent e);
		
		public partial class UiManifestRowChangeEvent : global::System.EventArgs {
			[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
			[global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
			public global::System.Data.DataRowAction Action {
				get {
					return this.rowAction;
				}
			}
		}
		
		private sealed class DtmKeyPair {
			public global::System.Guid SystemTag;
			public string Label;
		}
	}
}
