/*
 * Exposes rows of the typed DTMCatalogDataset as catalog entry objects behind the IDtm...
 * interfaces. The Create... methods turn an array of rows into an array of private wrapper
 * classes, one wrapper per row at the same index. Each wrapper keeps its row and this catalog data
 * object, so its navigation properties can call back into those Create methods to reach related
 * rows. UI manifest and device identification entries come from factories resolved from the IoC
 * container of the shared IBaseAspects. Wrappers copy no row values; they read the row on each
 * call, and each navigation read builds new wrapper objects.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using MelmeNix.DtmRuntime;

namespace MelmeNix.Runtime
{
	internal partial class DTMCatalogData : IDtmCatalogData, IDtmCatalogDataFdt2, IDtmCatalogDataFdt3
	{
		#region "Private properties/fields"

		/// <summary>
		/// Shared with every entry built here, which reach it through IDtmCatalogData.BaseAspects
		/// for the IoC container and for custom attribute access.
		/// </summary>
		private readonly IBaseAspects m_BaseAspects;

		#endregion

		#region "Public properties"

		public IBaseAspects BaseAspects
		{
			get => this.m_BaseAspects;
		}

		#endregion

		#region "Constructors"

		/// <summary>
		/// The aspects are stored as given and only read later, when a UI manifest, device
		/// identification or custom attribute lookup needs them.
		/// </summary>
		public DTMCatalogData(IBaseAspects aBaseAspects)
		{
			this.m_BaseAspects = aBaseAspects;
		}

		#endregion

		#region "IDtmCatalogData implementation"

		/// <summary>
		/// Wraps each format row in a DataSetFormatImpl at the same index. An empty array gives an
		/// empty result, and a null array throws ArgumentNullException before anything is
		/// allocated.
		/// </summary>
		public IDataSetFormatEntry[] CreateDataSetFormatInfos(DTMCatalogDataset.DataSetFormatRow[] aDataSetFormatRows)
		{
			if (aDataSetFormatRows == null)
				throw new ArgumentNullException("aDataSetFormatRows");

			var entries = new DataSetFormatImpl[aDataSetFormatRows.Length];
			for (var n = 0; n < aDataSetFormatRows.Length; n++)
			{
				entries[n] = new DataSetFormatImpl(this, aDataSetFormatRows[n]);
			}
			var dataSetFormatInfos = entries;
			return dataSetFormatInfos;
		}

		/// <summary>
		/// Same one-wrapper-per-row mapping for DTM vendor rows; each vendor entry later reaches
		/// its DTMs through CreateDtmInfos.
		/// </summary>
		public IDtmVendorEntry[] CreateDtmVendorInfos(DTMCatalogDataset.DTMVendorRow[] aDTMVendorRows)
		{
			if (aDTMVendorRows == null) throw new ArgumentNullException("aDTMVendorRows");

			var dtmVendorEntries = new DtmVendorImpl[aDTMVendorRows.Length];
			for (var n = 0; n < aDTMVendorRows.Length; n++)
			{
				dtmVendorEntries[n] = new DtmVendorImpl(this, aDTMVendorRows[n]);
			}
			var dtmVendorInfos = dtmVendorEntries;
			return dtmVendorInfos;
		}

		/// <summary>
		/// One DeviceVendorImpl per device vendor row, in input order.
		/// </summary>
		public IDeviceVendorEntry[] CreateDeviceVendorInfos(DTMCatalogDataset.DeviceVendorRow[] aDeviceVendorRows)
		{
			if (aDeviceVendorRows == null) throw new ArgumentNullException("aDeviceVendorRows");

			var entries = new DeviceVendorImpl[aDeviceVendorRows.Length];
			for (var n = 0; n < aDeviceVendorRows.Length; n++)
			{
				entries[n] = new DeviceVendorImpl(this, aDeviceVendorRows[n]);
			}
			var deviceVendorInfos = entries;
			return deviceVendorInfos;
		}

		/// <summary>
		/// One DeviceClassificationImpl per classification row, in input order.
		/// </summary>
		public IDeviceClassificationEntry[] CreateDeviceClassificationInfos(DTMCatalogDataset.DeviceClassificationRow[] aDeviceClassificationRows)
		{
			if (aDeviceClassificationRows == null) throw new ArgumentNullException("aDeviceClassificationRows");

			var entries = new DeviceClassificationImpl[aDeviceClassificationRows.Length];
			for (var n = 0; n < aDeviceClassificationRows.Length; n++)
			{
				entries[n] = new DeviceClassificationImpl(this, aDeviceClassificationRows[n]);
			}
			var deviceClassificationInfos = entries;
			return deviceClassificationInfos;
		}

		/// <summary>
		/// Used by the vendor, DTM type and DTM info entries to expand their child device type
		/// rows. Each row becomes a DeviceTypeInfoImpl built on the row constructor.
		/// </summary>
		public IDeviceTypeInfoEntry[] CreateDeviceTypeInfos(DTMCatalogDataset.DeviceTypeRow[] aDeviceTypeRows)
		{
			if (aDeviceTypeRows == null) throw new ArgumentNullException("aDeviceTypeRows");

			var entries = new DeviceTypeInfoImpl[aDeviceTypeRows.Length];
			for (var n = 0; n < aDeviceTypeRows.Length; n++)
			{
				entries[n] = new DeviceTypeInfoImpl(this, aDeviceTypeRows[n]);
			}
			var deviceTypeInfos = entries;
			return deviceTypeInfos;
		}

		/// <summary>
		/// Single-row variant: the row is passed to a new wrapper as given.
		/// </summary>
		public IDeviceTypeInfoEntry CreateDeviceTypeInfo(DTMCatalogDataset.DeviceTypeRow aDeviceTypeRow)
		{
			return new DeviceTypeInfoImpl(this, aDeviceTypeRow);
		}

		#region V2

		/// <summary>
		/// Explicit FDT2 implementation. After the null check, the rows go to an
		/// IDtmRuntimeFactoryFdt2 resolved from the IoC container on each call, so the manifest
		/// entry objects are built by that factory.
		/// </summary>
		IUiManifestEntryFdt2[] IDtmCatalogDataFdt2.CreateUiManifestInfos(DTMCatalogDataset.UiManifestRow[] aUiManifestRows)
		{
			if (aUiManifestRows == null) throw new ArgumentNullException("aUiManifestRows");
			return this.BaseAspects.IocContainer.Resolve<IDtmRuntimeFactoryFdt2>(true).CreateUiManifestInfos(aUiManifestRows);
		}

		#endregion

		#region V3

		/// <summary>
		/// FDT3 counterpart of the method above. It takes the same UiManifest rows but hands them
		/// to an IDtmRuntimeFactoryFdt3; DtmInfoEntryImpl.WebUiManifests reaches it through a cast.
		/// </summary>
		IUiManifestEntryFdt3[] IDtmCatalogDataFdt3.CreateUiManifestInfos(DTMCatalogDataset.UiManifestRow[] aUiManifestRows)
		{
			if (aUiManifestRows == null) throw new ArgumentNullException("aUiManifestRows");
			return this.BaseAspects.IocContainer.Resolve<IDtmRuntimeFactoryFdt3>(true).CreateUiManifestInfos(aUiManifestRows);
		}

		#endregion

		/// <summary>
		/// Overload on the link table: each SupportedDataSetFormats row becomes a
		/// DeviceTypeInfoImpl built on its second constructor, which keeps the link row instead of
		/// a device type row.
		/// </summary>
		public IDeviceTypeInfoEntry[] CreateDeviceTypeInfos(DTMCatalogDataset.SupportedDataSetFormatsRow[] aSupportedDataSetFormats)
		{
			if (aSupportedDataSetFormats == null) throw new ArgumentNullException("aSupportedDataSetFormats");

			var entries = new DeviceTypeInfoImpl[aSupportedDataSetFormats.Length];
			for (var n = 0; n < aSupportedDataSetFormats.Length; n++)
			{
				entries[n] = new DeviceTypeInfoImpl(this, aSupportedDataSetFormats[n]);
			}
			var deviceTypeInfos = entries;
			return deviceTypeInfos;
		}
		
		/// <summary>
		/// Called by DtmVendorImpl.DtmInfos with the vendor's child DTM info rows, one
		/// DtmInfoEntryImpl each.
		/// </summary>
		public IDtmInfoEntry[] CreateDtmInfos(DTMCatalogDataset.DTMInfoRow[] aDTMInfoRows)
		{
			if (aDTMInfoRows == null) throw new ArgumentNullException("aDTMInfoRows");

			var entries = new DtmInfoEntryImpl[aDTMInfoRows.Length];
			for (var n = 0; n < aDTMInfoRows.Length; n++)
			{
				entries[n] = new DtmInfoEntryImpl(this, aDTMInfoRows[n]);
			}
			var dtmInfos = entries;
			return dtmInfos;
		}

		/// <summary>
		/// One ProtocolEntryImpl per protocol row, in input order.
		/// </summary>
		public IProtocolEntry[] CreateProtocolInfos(DTMCatalogDataset.ProtocolRow[] aProtocolRows)
		{
			if (aProtocolRows == null) throw new ArgumentNullException("aProtocolRows");

			var entries = new ProtocolEntryImpl[aProtocolRows.Length];
			for (var n = 0; n < aProtocolRows.Length; n++)
			{
				entries[n] = new ProtocolEntryImpl(this, aProtocolRows[n]);
			}
			var protocolInfos = entries;
			return protocolInfos;
		}

		/// <summary>
		/// One DtmTypeEntryImpl per DTM type row.
		/// </summary>
		public IDtmTypeEntry[] CreateDtmTypeInfos(DTMCatalogDataset.DTMTypeRow[] aDtmTypeRows)
		{
			if (aDtmTypeRows == null) throw new ArgumentNullException("aDtmTypeRows");

			var entries = new DtmTypeEntryImpl[aDtmTypeRows.Length];
			for (var n = 0; n < aDtmTypeRows.Length; n++)
			{
				entries[n] = new DtmTypeEntryImpl(this, aDtmTypeRows[n]);
			}
			var dtmTypeInfos = entries;
			return dtmTypeInfos;
		}

		/// <summary>
		/// Device identification entries are built by an IDtmRuntimeFactoryFrameScope. It is
		/// resolved once per call and reused for every row, and each entry receives this catalog
		/// data object along with its row.
		/// </summary>
		public IDeviceIdentificationEntry[] CreateDeviceIdentificationInfos(DTMCatalogDataset.DeviceIdentificationRow[] aDeviceIdentificationRows)
		{
			if (aDeviceIdentificationRows == null)
				throw new ArgumentNullException("aDeviceIdentificationRows");
			if (aDeviceIdentificationRows == null)
				throw new ArgumentNullException("aDeviceIdentificationRows");

			var entries = new IDeviceIdentificationEntry[aDeviceIdentificationRows.Length];

			IDtmRuntimeFactoryFrameScope frameFactory = this.BaseAspects.IocContainer.Resolve<IDtmRuntimeFactoryFrameScope>(true);


			for (var n = 0; n < aDeviceIdentificationRows.Length; n++)
			{
				entries[n] = frameFactory.CreateDeviceIdentificationEntry(this, aDeviceIdentificationRows[n]);
			}
			return entries;
		}

		/// <summary>
		/// Each supported-protocol link row is replaced by the ProtocolRow it points at, so the
		/// result holds protocol entries, not link entries. For example, two link rows naming the
		/// same protocol give two separate entries for it.
		/// </summary>
		public IProtocolEntry[] CreateProtocolInfos(DTMCatalogDataset.SupportedProtocolsRow[] aSupportedProtocolsRows)
		{
			var entries = new IProtocolEntry[aSupportedProtocolsRows.Length];
			for (var n = 0; n < aSupportedProtocolsRows.Length; n++)
			{
				entries[n] = new ProtocolEntryImpl(this, aSupportedProtocolsRows[n].ProtocolRow);
			}
			return entries;
		}

		/// <summary>
		/// Same link-to-protocol mapping over the required-protocol link table.
		/// </summary>
		public IProtocolEntry[] CreateProtocolInfos(DTMCatalogDataset.RequiredProtocolsRow[] aRequiredProtocolsRows)
		{
			var entries = new IProtocolEntry[aRequiredProtocolsRows.Length];
			for (var n = 0; n < aRequiredProtocolsRows.Length; n++)
			{
				entries[n] = new ProtocolEntryImpl(this, aRequiredProtocolsRows[n].ProtocolRow);
			}
			return entries;
		}

		/// <summary>
		/// One LanguageEntryImpl per languages row, in input order.
		/// </summary>
		public ILanguageEntry[] CreateLanguageInfos(DTMCatalogDataset.LanguagesRow[] aLanguagesRows)
		{
			var entries = new ILanguageEntry[aLanguagesRows.Length];
			for (var n = 0; n < aLanguagesRows.Length; n++)
			{
				entries[n] = new LanguageEntryImpl(this, aLanguagesRows[n]);
			}
			return entries;
		}

		/// <summary>
		/// Used by DeviceTypeInfoImpl.SupportedDataSetFormatInfos; each link row becomes one
		/// SupportedDataSetFormatEntryImpl.
		/// </summary>
		public ISupportedDataSetFormatEntry[] CreateSupportedDataSetFormatInfos(DTMCatalogDataset.SupportedDataSetFormatsRow[] aSupportedDataSetFormatsRows)
		{
			var entries = new ISupportedDataSetFormatEntry[aSupportedDataSetFormatsRows.Length];
			for (var n = 0; n < aSupportedDataSetFormatsRows.Length; n++)
			{
				entries[n] = new SupportedDataSetFormatEntryImpl(this, aSupportedDataSetFormatsRows[n]);
			}
			return entries;
		}

		#endregion

		#region "Internal methods"

		internal Version GetVersionFromBytes(byte[] aBytes)
		{
			throw new NotImplementedException();
		}

		#endregion

		#region "Entry classes"

		/// <summary>
		/// Protocol view over a ProtocolRow. Its two device lists walk the protocol's child link
		/// rows back to their parent device types.
		/// </summary>
		private sealed class ProtocolEntryImpl : IProtocolEntry
		{
			#region "Private fields"

			private readonly DTMCatalogDataset.ProtocolRow ProtocolRow;
			private readonly IDtmCatalogData m_CatalogData;

			#endregion

			#region "IProtocolEntry implementation"

			public string Name
			{
				get => this.ProtocolRow.Name;
			}

			public Guid ProtocolId
			{
				get => this.ProtocolRow.ProtocolID;
			}

			public IDeviceTypeInfoEntry[] DevicesSupportingProtocol
			{
				get
				{
					// Child link rows from the supported-protocols relation. A link row with no
					// parent device type is skipped, so three link rows of which one lacks a
					// device give two entries.
					var protocolLinkRows = ProtocolRow.GetSupportedProtocolsRows();
					var deviceTypeInfos = new List<DeviceTypeInfoImpl>();
					foreach (var linkRow in protocolLinkRows)
					{
						if (linkRow.DeviceTypeRow != null)
						{
							deviceTypeInfos.Add(new DeviceTypeInfoImpl(this.m_CatalogData, linkRow.DeviceTypeRow));
						}
					}

					return deviceTypeInfos.ToArray();
				}
			}

			public IDeviceTypeInfoEntry[] DevicesRequiringProtocol
			{
				get {
					// Same walk over the required-protocols relation, with the same skipping of
					// link rows that have no device type.
					var protocolLinkRows = ProtocolRow.GetRequiredProtocolsRows();
					var deviceTypeInfos = new List<DeviceTypeInfoImpl>();
					foreach (var linkRow in protocolLinkRows)
					{
						if (linkRow.DeviceTypeRow != null)
						{
							deviceTypeInfos.Add(new DeviceTypeInfoImpl(this.m_CatalogData, linkRow.DeviceTypeRow));
						}
					}

					return deviceTypeInfos.ToArray();

				}
			}

			#endregion

			#region "Constructors"

			public ProtocolEntryImpl(IDtmCatalogData aCatalogData, DTMCatalogDataset.ProtocolRow aProtocolRow)
			{
				this.m_CatalogData = aCatalogData;
				ProtocolRow = aProtocolRow;
			}

			#endregion
		}

		private sealed class LanguageEntryImpl : ILanguageEntry
		{
			#region "Private fields"

			private readonly DTMCatalogDataset.LanguagesRow languagesRow;
			private readonly IDtmCatalogData m_CatalogData;

			#endregion

			#region "ILanguageEntry implementation"

			public string LCID
			{
				get => languagesRow.LCID;
			}

			/// <summary>
			/// Returns a single entry for the parent device type row of this language row, not an
			/// array.
			/// </summary>
			public IDeviceTypeInfoEntry DeviceTypes
			{
				get => new DeviceTypeInfoImpl(this.m_CatalogData, languagesRow.DeviceTypeRow);
			}

			#endregion

			#region "Constructors"

			public LanguageEntryImpl(IDtmCatalogData aCatalogData, DTMCatalogDataset.LanguagesRow aLanguagesRow)
			{
				this.m_CatalogData = aCatalogData;
				languagesRow = aLanguagesRow;
			}

			#endregion
		}

		private sealed class DeviceClassificationImpl : IDeviceClassificationEntry
		{
			#region "Private fields"

			private readonly DTMCatalogDataset.DeviceClassificationRow deviceClassificationRow;
			private readonly IDtmCatalogData m_CatalogData;

			#endregion

			#region "IDeviceClassificationEntry implementation"

			public string Classification
			{
				get => deviceClassificationRow.Classification;
			}

			public string Domain
			{
				get
				{
					// Typed DataSet properties throw StrongTypingException when the column holds
					// DBNull, and that case is reported as a null domain; any other exception
					// propagates unchanged.
					try
					{
						return deviceClassificationRow.Domain;
					}
					catch (StrongTypingException)
					{
						return null;
					}

					catch (Exception)
					{
						throw;
					}
				}
			}

			public IDeviceTypeInfoEntry[] DeviceTypes
			{
				get
				{
					// A classification row has one parent device type, so this yields a
					// one-element array built through the catalog data's CreateDeviceTypeInfos.
					var rows = new[] { deviceClassificationRow.DeviceTypeRow };
					return m_CatalogData.CreateDeviceTypeInfos(rows);
				}
			}

			#endregion

			#region "Constructors"

			public DeviceClassificationImpl(IDtmCatalogData aCatalogData, DTMCatalogDataset.DeviceClassificationRow aDeviceClassificationRow)
			{
				this.m_CatalogData = aCatalogData;
				deviceClassificationRow = aDeviceClassificationRow;
			}

			#endregion
		}

		private sealed class DataSetFormatImpl : IDataSetFormatEntry
		{
			#region "Private fields"

			private readonly DTMCatalogDataset.DataSetFormatRow dataSetFormatRow;
			private readonly IDtmCatalogData m_CatalogData;

			#endregion

			#region "IDataSetFormatEntry implementation"

			public Guid Id
			{
				get => dataSetFormatRow.FormatID;
			}

			public IDeviceTypeInfoEntry[] DeviceTypesUsingFormat
			{
				get
				{
					// Child device type rows that reference this format, each wrapped here
					// directly instead of through the catalog data.
					var deviceTypeRows = dataSetFormatRow.GetDeviceTypeRows();
					var entries = new DeviceTypeInfoImpl[deviceTypeRows.Length];
					for (var n = 0; n < deviceTypeRows.Length; n++)
					{
						entries[n] = new DeviceTypeInfoImpl(this.m_CatalogData, deviceTypeRows[n]);
					}
					var deviceTypeInfos = entries;
					return deviceTypeInfos;
				}
			}

			public string Description
			{
				get => dataSetFormatRow.Description;
			}
			#endregion

			#region "Constructors"

			public DataSetFormatImpl(IDtmCatalogData aCatalogData, DTMCatalogDataset.DataSetFormatRow aDataSetFormatRow)
			{
				this.m_CatalogData = aCatalogData;
				dataSetFormatRow = aDataSetFormatRow;
			}

			#endregion
		}

		private sealed class DtmVendorImpl : IDtmVendorEntry
		{
			#region "Private fields"

			private readonly DTMCatalogDataset.DTMVendorRow dtmVendorRow;
			private readonly IDtmCatalogData m_CatalogData;

			#endregion

			#region "IDtmVendorEntry implementation"

			public string Name
			{
				get => dtmVendorRow.Name;
			}

			public IDtmInfoEntry[] DtmInfos
			{
				get {
					// Goes back through the catalog data, so the vendor's DTM info entries are
					// built by CreateDtmInfos.
					var dtmInfos = m_CatalogData.CreateDtmInfos(dtmVendorRow.GetDTMInfoRows());
					return dtmInfos;
				}
			}

			#endregion

			#region "Constructors"

			public DtmVendorImpl(IDtmCatalogData aCatalogData, DTMCatalogDataset.DTMVendorRow aDTMVendorRow)
			{
				this.m_CatalogData = aCatalogData;
				dtmVendorRow = aDTMVendorRow;
			}

			#endregion
		}

		private sealed class DtmTypeEntryImpl : IDtmTypeEntry
		{
			#region "Private fields"

			private readonly DTMCatalogDataset.DTMTypeRow dtmTypeRow;
			private readonly IDtmCatalogData m_CatalogData;

			#endregion

			#region "IDtmType implementation"

			public string Type
			{
				// This string is what DeviceTypeInfoImpl.DTMType parses into a DtmCategory.
				get => dtmTypeRow.Type;
			}

			public IDeviceTypeInfoEntry[] DeviceTypes
			{
				// Child device type rows of this DTM type, expanded through the catalog data.
				get => m_CatalogData.CreateDeviceTypeInfos(dtmTypeRow.GetDeviceTypeRows());
			}
			#endregion

			#region "Constructors"

			public DtmTypeEntryImpl(IDtmCatalogData aCatalogData, DTMCatalogDataset.DTMTypeRow aDtmTypeRow)
			{
				this.m_CatalogData = aCatalogData;
				dtmTypeRow = aDtmTypeRow;
			}

			#endregion
		}

		private sealed partial class DtmInfoEntryImpl : IDtmInfoEntry, IDtmInfoEntryFdt1, IDtmInfoEntryFdt2, IDtmInfoEntryFdt3
		{
			#region "Private fields"

			private readonly DTMCatalogDataset.DTMInfoRow dtmInfoRow;
			private readonly IDtmCatalogData m_CatalogData;
			/// <summary>
			/// Built on the first read of CustomAttributes and then reused, but only by this
			/// wrapper instance; another wrapper for the same row builds its own.
			/// </summary>
			private CustomAttributes m_CustomAttributes;

			#endregion

			#region "Constructors"

			public DtmInfoEntryImpl(IDtmCatalogData aCatalogData, DTMCatalogDataset.DTMInfoRow aDtmInfoRow)
			{
				this.m_CatalogData = aCatalogData;
				dtmInfoRow = aDtmInfoRow;
			}

			#endregion

			#region "IDtmInfoEntry implementation"

			public ICustomAttributes CustomAttributes
			{
				get {
					if (this.m_CustomAttributes == null)
					{
						// The interactor works on a BaseAspectsHelper built from the shared
						// aspects with ReadWrite access, paired with this DTM info row.
						var baseAspects = new Data.BaseAspectsHelper(m_CatalogData.BaseAspects)
						{
							AccessMode = DataAccessModeEnum.ReadWrite
						};
						var customAttributesInteractor = new Runtime.ComponentImplementation.Catalog.CustomAttributesInteractor(baseAspects, dtmInfoRow);
						this.m_CustomAttributes = new CustomAttributes(customAttributesInteractor);
					}

					return this.m_CustomAttributes;
				}
			}

			public DtmInfo DtmInfoFdt3
			{
				get
				{
					// FDTXML holds Base64 text. It is decoded to bytes and deserialized into a
					// DtmInfo on the first read, and later reads return the cached object.
					return m_DtmInfoFdt3 ?? (m_DtmInfoFdt3 = new Persistence.Utilities.StandardSerializer().Deserialize<DtmInfo>(Convert.FromBase64String(this.dtmInfoRow.FDTXML)));
				}
			}

			public DtmInfo DtmInfoFdt2
			{
				get
				{
					// Decodes the same FDTXML column as DtmInfoFdt3 but caches the result in its
					// own field, so reading both properties deserializes twice.
					return m_DtmInfoFdt2 ?? (m_DtmInfoFdt2 = new Persistence.Utilities.StandardSerializer().Deserialize<DtmInfo>(Convert.FromBase64String(this.dtmInfoRow.FDTXML)));
				}
			}

			public DynamicClassReference DtmInfoBuilderRefFdt3
			{
				get
				{
					// DtmInfoBuilderRef is likewise Base64 text, deserialized once into a
					// DynamicClassReference and then cached.
					return m_DtmInfoBuilderRef ?? (m_DtmInfoBuilderRef = new Persistence.Utilities.StandardSerializer().Deserialize<DynamicClassReference>(Convert.FromBase64String(this.dtmInfoRow.DtmInfoBuilderRef)));
				}
			}

			public string DtmInfoXml
			{
				get
				{
					// Returns the stored column text unchanged, still in the Base64 form that the
					// properties above decode.
					return dtmInfoRow.FDTXML;
				}
			}

			public Version FdtVersion
			{
				get
				{
					var fdtVersionRow = dtmInfoRow.FdtVersionRow;
					// Built from the four parts of the parent FdtVersion row; for example, parts
					// 2, 1, 0, 0 give 2.1.0.0.
					return new Version(fdtVersionRow.Major, fdtVersionRow.Minor, fdtVersionRow.Build, fdtVersionRow.Revision);
				}
			}

			public string Name
			{
				get
				{
					return dtmInfoRow.Name;
				}
			}

			public string Version
			{
				get
				{
					return dtmInfoRow.Version;
				}
			}

			public string Date
			{
				get
				{
					return dtmInfoRow.Date;
				}
			}

			public IDtmVendorEntry Vendor
			{
				get
				{
					// Each read wraps the parent vendor row in a new DtmVendorImpl.
					return new DtmVendorImpl(m_CatalogData, dtmInfoRow.DTMVendorRow);
				}
			}

			public string ProgId
			{
				get
				{
					return dtmInfoRow.ProgID;
				}
			}

			public DynamicClassReference DtmRefFdt3
			{
				get
				{
					// The first use forces deserialization of FDTXML through DtmInfoFdt3.
					return this.DtmInfoFdt3.DtmRef;
				}
			}

			public DynamicClassReference DtmRefFdt2
			{
				get
				{
					return this.DtmInfoFdt2.DtmRef;
				}
			}

			public DynamicClassReference DtmInfoBuilderRefFdt2
			{
				get
				{
					// Deserializes the same DtmInfoBuilderRef column as DtmInfoBuilderRefFdt3,
					// into a separate cache field.
					return m_DtmInfoBuilderRefV2 ?? (m_DtmInfoBuilderRefV2 = new Persistence.Utilities.StandardSerializer().Deserialize<DynamicClassReference>(Convert.FromBase64String(this.dtmInfoRow.DtmInfoBuilderRef)));
				}
			}

			public Guid DtmTypeId
			{
				get
				{

					switch (FdtVersion.Major)
					{
						case 2:
							return this.DtmInfoFdt2.Id;
						case 3:
							return this.DtmInfoFdt3.Id;
							
					}
					return Guid.Empty;

				}
			}

			public string DtmInitData
			{
				get
				{
					return dtmInfoRow.DtmInitData;
				}
			}

			public string DtmRootPath
			{
				get
				{
					return dtmInfoRow.DtmRootPath;
				}
			}

			public IDeviceTypeInfoEntry[] DeviceTypes
			{
				get
				{
					// Child device type rows of this DTM, expanded through the catalog data.
					return m_CatalogData.CreateDeviceTypeInfos(dtmInfoRow.GetDeviceTypeRows());
				}
			}

			public IUiManifestEntryFdt2[] UiManifests
			{
				get
				{
					// Casts the catalog data to its FDT2 interface. DTMCatalogData implements it;
					// an IDtmCatalogData implementation without it makes the cast throw
					// InvalidCastException.
					return ((IDtmCatalogDataFdt2) m_CatalogData).CreateUiManifestInfos(dtmInfoRow.GetUiManifestRows());
				}
			}

			public IUiManifestEntryFdt3[] WebUiManifests
			{
				get
				{
					// Same cast pattern for the FDT3 interface, reading the same UiManifest child
					// rows.
					return ((IDtmCatalogDataFdt3) m_CatalogData).CreateUiManifestInfos(dtmInfoRow.GetUiManifestRows());
				}
			}

			#endregion

		}

		/// <summary>
		/// Device type view built on either a DeviceTypeRow or a SupportedDataSetFormatsRow. Only
		/// one of the two fields is set, and only SupportedDataSetFormatInfos reads the link row.
		/// </summary>
		private sealed class DeviceTypeInfoImpl : IDeviceTypeInfoEntry, IDeviceTypeInfoEntryFdt2, IDeviceTypeInfoEntryFdt3
		{
			#region "Private fields"

			private readonly DTMCatalogDataset.DeviceTypeRow deviceTypeRow;
			private readonly IDtmCatalogData m_CatalogData;
			private DTMCatalogDataset.SupportedDataSetFormatsRow m_SupportedDataSetFormatsRow;
			private CustomAttributes m_CustomAttributes;

			#endregion

			#region "Constructors"

			public DeviceTypeInfoImpl(IDtmCatalogData aCatalogData, DTMCatalogDataset.DeviceTypeRow aDeviceTypeRow)
			{
				this.m_CatalogData = aCatalogData;
				deviceTypeRow = aDeviceTypeRow;
			}

			public DeviceTypeInfoImpl(IDtmCatalogData aCatalogData, DTMCatalogDataset.SupportedDataSetFormatsRow aSupportedDataSetFormatsRow)
			{
				this.m_CatalogData = aCatalogData;
				this.m_SupportedDataSetFormatsRow = aSupportedDataSetFormatsRow;
			}

			#endregion

			#region "IDeviceTypeInfoEntry extended implementation"

			public ICustomAttributes CustomAttributes
			{
				get {
					if (this.m_CustomAttributes == null)
					{
						var baseAspects = new Data.BaseAspectsHelper(m_CatalogData.BaseAspects)
						{
							AccessMode = DataAccessModeEnum.ReadWrite
						};
						// Custom attributes are created lazily and cached per wrapper, as in
						// DtmInfoEntryImpl, but paired here with the device type row.
						var customAttributesInteractor = new Runtime.ComponentImplementation.Catalog.CustomAttributesInteractor(baseAspects, this.deviceTypeRow);
						this.m_CustomAttributes = new CustomAttributes(customAttributesInteractor);
					}
					return this.m_CustomAttributes;
				}
			}

			#endregion

			#region "IDeviceTypeInfoEntry implementation"

			public IDtmInfoEntry DTM
			{
				get
				{
					// Wraps the parent DTM info row; each read creates a new DtmInfoEntryImpl with
					// its own deserialization caches.
					return new DtmInfoEntryImpl(m_CatalogData, deviceTypeRow.DTMInfoRow);
				}
			}

			public string FDTXml
			{
				get
				{
					return deviceTypeRow.FDTXML;
				}
			}

			public string Name
			{
				get
				{
					return deviceTypeRow.Name;
				}
			}

			public string Version
			{
				get
				{
					return deviceTypeRow.Version;
				}
			}

			public Version FdtVersion
			{
				get
				{
					if (deviceTypeRow.DTMInfoRow != null)
					{
						var fdtVersionRow = deviceTypeRow.DTMInfoRow.FdtVersionRow;
						if (fdtVersionRow != null)
						{
							return new Version(fdtVersionRow.Major, fdtVersionRow.Minor, fdtVersionRow.Build, fdtVersionRow.Revision);
						}
					}
					return new Version(1, 2, 0, 0);
				}
			}

			public string Date
			{
				get
				{
					return deviceTypeRow.Date;
				}
			}

			public IDeviceVendorEntry Vendor
			{
				get
				{
					var deviceVendorImpl = new DeviceVendorImpl(m_CatalogData, deviceTypeRow.DeviceVendorRow);
					return deviceVendorImpl;
				}
			}

			public Guid Id
			{
				get
				{
					return deviceTypeRow.ID;
				}
			}

			public string IdVersion
			{
				get
				{
					return deviceTypeRow.IDVersion;
				}
			}

			public IDeviceClassificationEntry[] Classifications
			{
				get
				{
					// A null row array gives an empty array; otherwise there is one classification
					// entry per child row, in order.
					DTMCatalogDataset.DeviceClassificationRow[] rows = deviceTypeRow.GetDeviceClassificationRows();
					if (rows == null)
						return Array.Empty<IDeviceClassificationEntry>();

					var entries = new DeviceClassificationImpl[rows.Length];
					for (var n = 0; n < entries.Length; n++)
					{
						entries[n] = new DeviceClassificationImpl(m_CatalogData, rows[n]);
					}
					IDeviceClassificationEntry[] classentries = entries;
					return classentries;
				}
			}

			public IDeviceIdentificationEntry[] DeviceIdentifications
			{
				get {
					DTMCatalogDataset.DeviceIdentificationRow[] rows = deviceTypeRow.GetDeviceIdentificationRows();
					if (rows == null)
						return Array.Empty<IDeviceIdentificationEntry>();

					
					var entries = new IDeviceIdentificationEntry[rows.Length];


					// Same factory path as CreateDeviceIdentificationInfos, resolved from the IoC
					// container on each read.
					IDtmRuntimeFactoryFrameScope frameFactory = this.m_CatalogData.BaseAspects.IocContainer.Resolve<IDtmRuntimeFactoryFrameScope>(true);

					for (var n = 0; n < entries.Length; n++)
					{
						entries[n] = frameFactory.CreateDeviceIdentificationEntry(this.m_CatalogData, rows[n]);
					}
					IDeviceIdentificationEntry[] deviceidentitiesentries = entries;
					return deviceidentitiesentries;
				}
			}

			public IDtmTypeEntry Type
			{
				get
				{
					return new DtmTypeEntryImpl(m_CatalogData, deviceTypeRow.DTMTypeRow);
				}
			}

			public DtmCategory DTMType
			{
				get
				{
					// Parses the DTM type's Type string into DtmCategory, ignoring case. A string
					// matching no member name makes Enum.Parse throw ArgumentException, and a null
					// string throws ArgumentNullException.
					return (DtmCategory) Enum.Parse(typeof(DtmCategory), this.Type.Type, true);					
				}
			}

			public Icon DeviceIcon
			{
				get
				{
					if (string.IsNullOrEmpty(deviceTypeRow.DeviceIcon))
					{
						return null;
					}

					// Icon lookups are served by the owning typed dataset, reached through the
					// row's table.
					var dataset = (DTMCatalogDataset)deviceTypeRow.Table.DataSet;

					// The icon is loaded from the file named in DeviceIcon when there is no DTM
					// info row, no FDT version row, or a major version below 2. FDT 2 and later
					// read the stored icon keyed by the device type ID and that name.
					if (deviceTypeRow.DTMInfoRow == null || deviceTypeRow.DTMInfoRow.FdtVersionRow == null ||
					    deviceTypeRow.DTMInfoRow.FdtVersionRow.Major < 2)
					{
						return dataset.LoadDeviceIconFromFile(deviceTypeRow.DeviceIcon);
					}
					return dataset.GetStoredIcon(deviceTypeRow.ID, deviceTypeRow.DeviceIcon);
				}
			}

			public IProtocolEntry[] SupportedProtocols
			{
				get
				{
					// Uses the supported-protocol link overload, which returns the linked protocol
					// entries.
					return m_CatalogData.CreateProtocolInfos(deviceTypeRow.GetSupportedProtocolsRows());
				}
			}

			public IProtocolEntry[] RequiredProtocols
			{
				get
				{
					return m_CatalogData.CreateProtocolInfos(deviceTypeRow.GetRequiredProtocolsRows());
				}
			}

			public ILanguageEntry[] SupportedLanguages
			{
				get
				{
					return m_CatalogData.CreateLanguageInfos(deviceTypeRow.GetLanguagesRows());
				}
			}

			public IDataSetFormatEntry CurrentDataSetFormatInfo
			{
				get {
					// A device type with no current format row gives null rather than an entry.
					var formatRow = deviceTypeRow.DataSetFormatRow;
					if (formatRow != null)
					{
						return new DataSetFormatImpl(m_CatalogData, formatRow);
					}
					return null;
				}
			}

			public ISupportedDataSetFormatEntry[] SupportedDataSetFormatInfos
			{
				get
				{
					// The null-conditional read covers the link-row constructor, where
					// deviceTypeRow is unset; in that case the rows come from the link row's
					// parent device type. If neither source yields rows, the result is null, not
					// an empty array.
					var supportedFormats = deviceTypeRow?.GetSupportedDataSetFormatsRows();
					if (this.m_SupportedDataSetFormatsRow != null && this.m_SupportedDataSetFormatsRow.DeviceTypeRow != null)
						supportedFormats = this.m_SupportedDataSetFormatsRow.DeviceTypeRow.GetSupportedDataSetFormatsRows();

					if (supportedFormats != null)
					{
						return m_CatalogData.CreateSupportedDataSetFormatInfos(supportedFormats);
					}
					return null;
				}
			}

			public StaticFunctionInfo StaticFunctionInfoFdt3
			{
				get
				{
					// StaticFunctionInfo is Base64 text deserialized on every read, with no
					// caching. A null or empty column gives null.
					string strStaticFunctionInfo = deviceTypeRow.StaticFunctionInfo;
					if (!string.IsNullOrEmpty(strStaticFunctionInfo))
					{
						return new Persistence.Utilities.StandardSerializer().Deserialize<StaticFunctionInfo>(Convert.FromBase64String(strStaticFunctionInfo));
					}
					return null;
				}
			}

			public StaticFunctionInfo StaticFunctionInfoFdt2
			{
				get
				{
					// Same column and decoding as the FDT3 variant.
					var strStaticFunctionInfo = deviceTypeRow.StaticFunctionInfo;
					if (!string.IsNullOrEmpty(strStaticFunctionInfo))
					{
						return new Persistence.Utilities.StandardSerializer().Deserialize<StaticFunctionInfo>(Convert.FromBase64String(strStaticFunctionInfo));
					}
					return null;
				}
			}

			#endregion
		}

		/// <summary>
		/// Entry for one SupportedDataSetFormats link row, exposing its FormatID, SupportLevel and
		/// parent device type.
		/// </summary>
		private sealed class SupportedDataSetFormatEntryImpl : ISupportedDataSetFormatEntry
		{
			#region "Private fields"

			private readonly DTMCatalogDataset.SupportedDataSetFormatsRow m_SupportedDataSetFormatsRow;
			private readonly IDtmCatalogData m_CatalogData;

			#endregion

			#region "Constructors"

			public SupportedDataSetFormatEntryImpl(IDtmCatalogData aCatalogData, DTMCatalogDataset.SupportedDataSetFormatsRow aSupportedDataSetFormatsRow)
			{
				this.m_CatalogData = aCatalogData;
				this.m_SupportedDataSetFormatsRow = aSupportedDataSetFormatsRow;
			}

			#endregion

			#region "ISupportedDataSetFormatEntry implementation"

			public Guid ID
			{
				get
				{
					return m_SupportedDataSetFormatsRow.FormatID;
				}
			}

			public IDeviceTypeInfoEntry DeviceTypeSupportingFormat
			{
				get
				{
					// Wraps the link row's parent device type using the row constructor, so the
					// result can reach all device type data.
					return new DeviceTypeInfoImpl(m_CatalogData, m_SupportedDataSetFormatsRow.DeviceTypeRow);
				}
			}

			public string SupportLevel
			{
				get
				{
					return m_SupportedDataSetFormatsRow.SupportLevel;
				}
			}

			public string Description
			{
				get
				{
					throw new NotImplementedException();
				}
			}

			#endregion
		}

		private sealed class DeviceVendorImpl : IDeviceVendorEntry
		{
			#region "Private fields"

			private readonly DTMCatalogDataset.DeviceVendorRow deviceVendorRow;
			private readonly IDtmCatalogData m_CatalogData;

			#endregion

			#region "IDeviceVendorEntry implementation"

			public string Name
			{
				get => deviceVendorRow.Name;
			}
			
			public IDeviceTypeInfoEntry[] DeviceTypes
			{
				// Child device type rows of the vendor, expanded through the catalog data.
				get => this.m_CatalogData.CreateDeviceTypeInfos(deviceVendorRow.GetDeviceTypeRows());
			}

			#endregion

			#region "Constructors"

			public DeviceVendorImpl(IDtmCatalogData aCatalogData, DTMCatalogDataset.DeviceVendorRow aDeviceVendorRow)
			{
				this.m_CatalogData = aCatalogData;
				deviceVendorRow = aDeviceVendorRow;
			}

			#endregion
		}

		#endregion

	}
}
