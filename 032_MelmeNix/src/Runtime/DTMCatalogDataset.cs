// The typed data set of the DTM catalog (tables, rows, relations) as the TypedDataSetGenerator makes it from
// the catalog schema; 032 holds the UiManifest table and parts of the SupportedProtocols row.
namespace MelmeNix.Runtime {
    using System;
    using System.Data;

    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.Xml.Serialization.XmlRootAttribute("DTMCatalogDataset")]
    public partial class DTMCatalogDataset : global::System.Data.DataSet {
        /// <summary>
        /// Typed reference to the table that Tables holds under the name "DTMVendor". InitClass
        /// creates it, and InitVars reads it again by name after a clone or deserialization, so
        /// this field and the collection entry are the same object. Its Name column is the parent
        /// key that DTMInfo.Vendor must match.
        /// </summary>
        private DTMVendorDataTable tableDTMVendor;
        /// <summary>
        /// Reference to the "DeviceVendor" table. Its Name column is the parent key for
        /// DeviceType.Vendor. Like every table field here, it is only as current as the last run of
        /// InitClass or InitVars.
        /// </summary>
        private DeviceVendorDataTable tableDeviceVendor;
        /// <summary>
        /// Reference to the "DTMType" table. While constraints are enforced, a DeviceType row's
        /// DTMType string must be DBNull or equal the Type of one of these rows.
        /// </summary>
        private DTMTypeDataTable tableDTMType;
        /// <summary>
        /// Reference to the "Protocol" table, keyed by the Guid ProtocolID. RequiredProtocols and
        /// SupportedProtocols rows point at it, and deleting a protocol removes those rows through
        /// the cascade rules set in InitClass.
        /// </summary>
        private ProtocolDataTable tableProtocol;
        /// <summary>
        /// Reference to the "FdtVersion" table. Its FdtVersionID is numbered automatically from 1
        /// and is the key that DTMInfo.FdtVersionID refers to.
        /// </summary>
        private FdtVersionDataTable tableFdtVersion;
        /// <summary>
        /// Reference to the "DataSetFormat" table, keyed by FormatID. Both DeviceType and
        /// SupportedDataSetFormats carry a FormatID that must name one of its rows.
        /// </summary>
        private DataSetFormatDataTable tableDataSetFormat;
        /// <summary>
        /// Reference to the "DTMInfo" table. Its auto-numbered DTMInfoID is the parent key for
        /// DeviceType.DTMInfoID and for the DtmID column of the UiManifest table.
        /// </summary>
        private DTMInfoDataTable tableDTMInfo;
        /// <summary>
        /// Reference to the "DeviceType" table, which sits in the middle of the schema. Four parent
        /// relations lead into it, and six child relations leave from its DeviceTypeID.
        /// </summary>
        private DeviceTypeDataTable tableDeviceType;
        /// <summary>
        /// Reference to "DeviceClassification", one of the six tables tied to a device type through
        /// a DeviceTypeID column.
        /// </summary>
        private DeviceClassificationDataTable tableDeviceClassification;
        /// <summary>
        /// Reference to "DeviceIdentification". Its rows hang off a device type, but its own
        /// ProtocolID column takes part in no relation, so nothing checks that value against the
        /// Protocol table.
        /// </summary>
        private DeviceIdentificationDataTable tableDeviceIdentification;
        /// <summary>
        /// Reference to "Languages", a child table of DeviceType with no key of its own. It holds
        /// LCID strings.
        /// </summary>
        private LanguagesDataTable tableLanguages;
        /// <summary>
        /// Reference to "RequiredProtocols", a link table with no key that pairs a device type with
        /// a protocol it requires.
        /// </summary>
        private RequiredProtocolsDataTable tableRequiredProtocols;
        /// <summary>
        /// Reference to "SupportedProtocols", a link table of the same shape as RequiredProtocols.
        /// It has a ProtocolID and a DeviceTypeID, and each is checked against its parent table.
        /// </summary>
        private SupportedProtocolsDataTable tableSupportedProtocols;
        /// <summary>
        /// Reference to "SupportedDataSetFormats", a link table that joins a device type to a data
        /// set format and adds a SupportLevel string.
        /// </summary>
        private SupportedDataSetFormatsDataTable tableSupportedDataSetFormats;
        /// <summary>
        /// Reference to "DTMModificationFlag", the only table that takes part in no relation and no
        /// foreign key constraint.
        /// </summary>
        private DTMModificationFlagDataTable tableDTMModificationFlag;
        /// <summary>
        /// Reference to the "UiManifest" table. Its DtmID column is the child side of the
        /// DTMInfo_UiManifest relation.
        /// </summary>
        private UiManifestDataTable tableUiManifest;
        /// <summary>
        /// Each relation field mirrors the Relations entry of the same name, and InitVars restores
        /// it. A relation only gives navigation (GetChildRows, GetParentRow). The check that a
        /// child key exists among the parents comes from the foreign key constraint with the same
        /// name. This relation maps DTMVendor.Name to DTMInfo.Vendor.
        /// </summary>
        private global::System.Data.DataRelation relationDTMVendor_DTMInfo;
        /// <summary>
        /// Maps FdtVersion.FdtVersionID to DTMInfo.FdtVersionID, so an FdtVersion row can list the
        /// DTMs stored against that version.
        /// </summary>
        private global::System.Data.DataRelation relationFdtVersion_DTMInfo;
        /// <summary>
        /// Maps DeviceVendor.Name to DeviceType.Vendor.
        /// </summary>
        private global::System.Data.DataRelation relationDeviceVendor_DeviceType;
        /// <summary>
        /// Maps DTMType.Type to DeviceType.DTMType.
        /// </summary>
        private global::System.Data.DataRelation relationDTMType_DeviceType;
        /// <summary>
        /// Maps DataSetFormat.FormatID to DeviceType.FormatID.
        /// </summary>
        private global::System.Data.DataRelation relationDataSetFormat_DeviceType;
        /// <summary>
        /// Maps DTMInfo.DTMInfoID to DeviceType.DTMInfoID. This ties each device type to the DTM
        /// row it belongs to, and the delete cascades from vendor and FDT version travel along it.
        /// </summary>
        private global::System.Data.DataRelation relationDTMInfo_DeviceType;
        /// <summary>
        /// Maps DTMInfo.DTMInfoID to the DtmID column of the UiManifest table.
        /// </summary>
        private global::System.Data.DataRelation relationDTMInfo_UiManifest;
        /// <summary>
        /// From here on, each DeviceType_… relation maps DeviceType.DeviceTypeID to the
        /// DeviceTypeID column of one child table. This one maps to DeviceClassification.
        /// </summary>
        private global::System.Data.DataRelation relationDeviceType_DeviceClassification;
        /// <summary>
        /// DeviceType to DeviceIdentification, again by DeviceTypeID.
        /// </summary>
        private global::System.Data.DataRelation relationDeviceType_DeviceIdentification;
        /// <summary>
        /// DeviceType to Languages. Languages has no unique constraint, so one device type may hold
        /// the same LCID in more than one row.
        /// </summary>
        private global::System.Data.DataRelation relationDeviceType_Languages;
        /// <summary>
        /// DeviceType side of the RequiredProtocols link table. Every RequiredProtocols row has
        /// this parent and a Protocol parent.
        /// </summary>
        private global::System.Data.DataRelation relationDeviceType_RequiredProtocols;
        /// <summary>
        /// Maps Protocol.ProtocolID to RequiredProtocols.ProtocolID.
        /// </summary>
        private global::System.Data.DataRelation relationProtocol_RequiredProtocols;
        /// <summary>
        /// DeviceType side of the SupportedProtocols link table.
        /// </summary>
        private global::System.Data.DataRelation relationDeviceType_SupportedProtocols;
        /// <summary>
        /// Protocol side of the SupportedProtocols link table.
        /// </summary>
        private global::System.Data.DataRelation relationProtocol_SupportedProtocols;
        /// <summary>
        /// DeviceType side of SupportedDataSetFormats.
        /// </summary>
        private global::System.Data.DataRelation relationDeviceType_SupportedDataSetFormats;
        /// <summary>
        /// Maps DataSetFormat.FormatID to SupportedDataSetFormats.FormatID.
        /// </summary>
        private global::System.Data.DataRelation relationDataSetFormat_SupportedDataSetFormats;

        /// <summary>
        /// Builds an empty catalog with the whole schema: sixteen tables, sixteen foreign key
        /// constraints and sixteen relations, all created by InitClass. Every typed table property
        /// is non-null once this constructor returns.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public DTMCatalogDataset() {
            // BeginInit and EndInit bracket InitClass so the schema is put together as one
            // initialization of the data set. InitClass must stay between the two calls.
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }

        /// <summary>
        /// Constructor used when a serialized catalog is read back. It does not call InitClass. It
        /// only calls InitVars(true), which sets each table and relation field from whatever the
        /// base collections hold under its name, and leaves a field null when no such entry exists.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        protected DTMCatalogDataset(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context, false) {
            this.InitVars(true);
        }

        /// <summary>
        /// Typed access to the DTMVendor table. It returns the field that InitVars keeps pointed at
        /// the Tables entry of that name.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public DTMVendorDataTable DTMVendor {
            get { return this.tableDTMVendor; }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public DeviceVendorDataTable DeviceVendor {
            get { return this.tableDeviceVendor; }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public DTMTypeDataTable DTMType {
            get { return this.tableDTMType; }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public ProtocolDataTable Protocol {
            get { return this.tableProtocol; }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public FdtVersionDataTable FdtVersion {
            get { return this.tableFdtVersion; }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public DataSetFormatDataTable DataSetFormat {
            get { return this.tableDataSetFormat; }
        }

        /// <summary>
        /// Typed access to DTMInfo. This is where a DTM's name, ProgID, FDT XML and FDT version
        /// link are read.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public DTMInfoDataTable DTMInfo {
            get { return this.tableDTMInfo; }
        }

        /// <summary>
        /// Typed access to DeviceType, the table most callers walk from, either down to its six
        /// child tables or up to its four parents.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public DeviceTypeDataTable DeviceType {
            get { return this.tableDeviceType; }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public DeviceClassificationDataTable DeviceClassification {
            get { return this.tableDeviceClassification; }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public DeviceIdentificationDataTable DeviceIdentification {
            get { return this.tableDeviceIdentification; }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public LanguagesDataTable Languages {
            get { return this.tableLanguages; }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public RequiredProtocolsDataTable RequiredProtocols {
            get { return this.tableRequiredProtocols; }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public SupportedProtocolsDataTable SupportedProtocols {
            get { return this.tableSupportedProtocols; }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public SupportedDataSetFormatsDataTable SupportedDataSetFormats {
            get { return this.tableSupportedDataSetFormats; }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public DTMModificationFlagDataTable DTMModificationFlag {
            get { return this.tableDTMModificationFlag; }
        }

        /// <summary>
        /// Typed access to the UiManifest table, whose rows are children of DTMInfo rows.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public UiManifestDataTable UiManifest {
            get { return this.tableUiManifest; }
        }

        /// <summary>
        /// Copies the schema (tables, columns, constraints, relations) without the rows, as
        /// DataSet.Clone does. InitVars then rebinds the copy's table and relation fields by name,
        /// so its typed properties point at tables inside the copy. Without that step they could
        /// point at other instances or stay null.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public override global::System.Data.DataSet Clone() {
            DTMCatalogDataset cln = ((DTMCatalogDataset)(base.Clone()));
            cln.InitVars();
            return cln;
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        protected override global::System.Xml.Schema.XmlSchema GetSchemaSerializable() {
            // Writes this instance's schema into memory and parses it back as an XmlSchema. The
            // result therefore describes the set as it is now, including any columns or tables
            // added at run time.
            global::System.IO.MemoryStream stream = new global::System.IO.MemoryStream();
            this.WriteXmlSchema(new global::System.Xml.XmlTextWriter(stream, null));
            // The writer leaves the stream at its end. Rewinding to 0 is what lets XmlSchema.Read
            // see the document instead of an empty stream.
            stream.Position = 0;
            return global::System.Xml.Schema.XmlSchema.Read(new global::System.Xml.XmlTextReader(stream), null);
        }

        /// <summary>
        /// Shorthand for InitVars(true), used by Clone, so each table's column fields are rebound
        /// along with the table fields.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        internal void InitVars() {
            this.InitVars(true);
        }

        /// <summary>
        /// Re-reads every table and relation field by name from the base collections. A missing
        /// name gives null for that field. An entry that is not of the expected typed class makes
        /// the cast throw InvalidCastException. With initTable true, each table found also rebinds
        /// its column fields. With false, only the table references change.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        internal void InitVars(bool initTable) {
            // Example: after a clone, Tables["DTMVendor"] holds the copy's table. This line moves
            // the field to that table, and BindColumns then moves its nameColumn to the copy's
            // "Name" column.
            this.tableDTMVendor = ((DTMVendorDataTable)(base.Tables["DTMVendor"]));
            // The null check lets InitVars run on a set that lacks some tables without throwing.
            if ((initTable == true) && (this.tableDTMVendor != null)) {
                this.tableDTMVendor.BindColumns();
            }
            this.tableDeviceVendor = ((DeviceVendorDataTable)(base.Tables["DeviceVendor"]));
            if ((initTable == true) && (this.tableDeviceVendor != null)) {
                this.tableDeviceVendor.BindColumns();
            }
            this.tableDTMType = ((DTMTypeDataTable)(base.Tables["DTMType"]));
            if ((initTable == true) && (this.tableDTMType != null)) {
                this.tableDTMType.BindColumns();
            }
            this.tableProtocol = ((ProtocolDataTable)(base.Tables["Protocol"]));
            if ((initTable == true) && (this.tableProtocol != null)) {
                this.tableProtocol.BindColumns();
            }
            this.tableFdtVersion = ((FdtVersionDataTable)(base.Tables["FdtVersion"]));
            if ((initTable == true) && (this.tableFdtVersion != null)) {
                this.tableFdtVersion.BindColumns();
            }
            this.tableDataSetFormat = ((DataSetFormatDataTable)(base.Tables["DataSetFormat"]));
            if ((initTable == true) && (this.tableDataSetFormat != null)) {
                this.tableDataSetFormat.BindColumns();
            }
            this.tableDTMInfo = ((DTMInfoDataTable)(base.Tables["DTMInfo"]));
            if ((initTable == true) && (this.tableDTMInfo != null)) {
                this.tableDTMInfo.BindColumns();
            }
            this.tableDeviceType = ((DeviceTypeDataTable)(base.Tables["DeviceType"]));
            if ((initTable == true) && (this.tableDeviceType != null)) {
                this.tableDeviceType.BindColumns();
            }
            this.tableDeviceClassification = ((DeviceClassificationDataTable)(base.Tables["DeviceClassification"]));
            if ((initTable == true) && (this.tableDeviceClassification != null)) {
                this.tableDeviceClassification.BindColumns();
            }
            this.tableDeviceIdentification = ((DeviceIdentificationDataTable)(base.Tables["DeviceIdentification"]));
            if ((initTable == true) && (this.tableDeviceIdentification != null)) {
                this.tableDeviceIdentification.BindColumns();
            }
            this.tableLanguages = ((LanguagesDataTable)(base.Tables["Languages"]));
            if ((initTable == true) && (this.tableLanguages != null)) {
                this.tableLanguages.BindColumns();
            }
            this.tableRequiredProtocols = ((RequiredProtocolsDataTable)(base.Tables["RequiredProtocols"]));
            if ((initTable == true) && (this.tableRequiredProtocols != null)) {
                this.tableRequiredProtocols.BindColumns();
            }
            this.tableSupportedProtocols = ((SupportedProtocolsDataTable)(base.Tables["SupportedProtocols"]));
            if ((initTable == true) && (this.tableSupportedProtocols != null)) {
                this.tableSupportedProtocols.BindColumns();
            }
            this.tableSupportedDataSetFormats = ((SupportedDataSetFormatsDataTable)(base.Tables["SupportedDataSetFormats"]));
            if ((initTable == true) && (this.tableSupportedDataSetFormats != null)) {
                this.tableSupportedDataSetFormats.BindColumns();
            }
            this.tableDTMModificationFlag = ((DTMModificationFlagDataTable)(base.Tables["DTMModificationFlag"]));
            if ((initTable == true) && (this.tableDTMModificationFlag != null)) {
                this.tableDTMModificationFlag.BindColumns();
            }
            this.tableUiManifest = ((UiManifestDataTable)(base.Tables["UiManifest"]));
            if ((initTable == true) && (this.tableUiManifest != null)) {
                this.tableUiManifest.BindColumns();
            }
            // Relations[name] returns null for an unknown name, so a set without a relation leaves
            // the matching field null instead of failing.
            this.relationDTMVendor_DTMInfo = this.Relations["DTMVendor_DTMInfo"];
            this.relationFdtVersion_DTMInfo = this.Relations["FdtVersion_DTMInfo"];
            this.relationDeviceVendor_DeviceType = this.Relations["DeviceVendor_DeviceType"];
            this.relationDTMType_DeviceType = this.Relations["DTMType_DeviceType"];
            this.relationDataSetFormat_DeviceType = this.Relations["DataSetFormat_DeviceType"];
            this.relationDTMInfo_DeviceType = this.Relations["DTMInfo_DeviceType"];
            this.relationDTMInfo_UiManifest = this.Relations["DTMInfo_UiManifest"];
            this.relationDeviceType_DeviceClassification = this.Relations["DeviceType_DeviceClassification"];
            this.relationDeviceType_DeviceIdentification = this.Relations["DeviceType_DeviceIdentification"];
            this.relationDeviceType_Languages = this.Relations["DeviceType_Languages"];
            this.relationDeviceType_RequiredProtocols = this.Relations["DeviceType_RequiredProtocols"];
            this.relationProtocol_RequiredProtocols = this.Relations["Protocol_RequiredProtocols"];
            this.relationDeviceType_SupportedProtocols = this.Relations["DeviceType_SupportedProtocols"];
            this.relationProtocol_SupportedProtocols = this.Relations["Protocol_SupportedProtocols"];
            this.relationDeviceType_SupportedDataSetFormats = this.Relations["DeviceType_SupportedDataSetFormats"];
            this.relationDataSetFormat_SupportedDataSetFormats = this.Relations["DataSetFormat_SupportedDataSetFormats"];
        }

        /// <summary>
        /// Creates the schema in three passes: tables, then foreign key constraints, then
        /// relations. A constraint needs both its parent and child tables to exist, and a relation
        /// needs its tables to be in this set's collection, so the passes cannot be swapped.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        private void InitClass() {
            // The data set name is also the root element name used when the set is written as XML.
            this.DataSetName = "DTMCatalogDataset";
            this.Prefix = "";
            // Sets the XML namespace the tables are written under. XML read into this set must use
            // the same namespace for its elements to match these tables.
            this.Namespace = "http://tempuri.org/DTMCatalogDataset.xsd";
            // With constraints enforced, adding or changing a row that breaks a unique or foreign
            // key constraint throws at once. A child key that is DBNull is not checked, so a child
            // row may exist with no parent.
            this.EnforceConstraints = true;
            // IncludeSchema makes serialization carry the full schema alongside the data.
            this.SchemaSerializationMode = global::System.Data.SchemaSerializationMode.IncludeSchema;
            // Each table is created and added before any constraint refers to it. From here on,
            // the field and the Tables entry are the same object.
            this.tableDTMVendor = new DTMVendorDataTable();
            base.Tables.Add(this.tableDTMVendor);
            this.tableDeviceVendor = new DeviceVendorDataTable();
            base.Tables.Add(this.tableDeviceVendor);
            this.tableDTMType = new DTMTypeDataTable();
            base.Tables.Add(this.tableDTMType);
            this.tableProtocol = new ProtocolDataTable();
            base.Tables.Add(this.tableProtocol);
            this.tableFdtVersion = new FdtVersionDataTable();
            base.Tables.Add(this.tableFdtVersion);
            this.tableDataSetFormat = new DataSetFormatDataTable();
            base.Tables.Add(this.tableDataSetFormat);
            this.tableDTMInfo = new DTMInfoDataTable();
            base.Tables.Add(this.tableDTMInfo);
            this.tableDeviceType = new DeviceTypeDataTable();
            base.Tables.Add(this.tableDeviceType);
            this.tableDeviceClassification = new DeviceClassificationDataTable();
            base.Tables.Add(this.tableDeviceClassification);
            this.tableDeviceIdentification = new DeviceIdentificationDataTable();
            base.Tables.Add(this.tableDeviceIdentification);
            this.tableLanguages = new LanguagesDataTable();
            base.Tables.Add(this.tableLanguages);
            this.tableRequiredProtocols = new RequiredProtocolsDataTable();
            base.Tables.Add(this.tableRequiredProtocols);
            this.tableSupportedProtocols = new SupportedProtocolsDataTable();
            base.Tables.Add(this.tableSupportedProtocols);
            this.tableSupportedDataSetFormats = new SupportedDataSetFormatsDataTable();
            base.Tables.Add(this.tableSupportedDataSetFormats);
            this.tableDTMModificationFlag = new DTMModificationFlagDataTable();
            base.Tables.Add(this.tableDTMModificationFlag);
            this.tableUiManifest = new UiManifestDataTable();
            base.Tables.Add(this.tableUiManifest);
            // DTMInfo.Vendor must be DBNull or equal the Name of a DTMVendor row. The constraint
            // belongs to the child table, so it is added to DTMInfo's Constraints.
            global::System.Data.ForeignKeyConstraint fkcDTMVendor_DTMInfo = new global::System.Data.ForeignKeyConstraint("DTMVendor_DTMInfo", new global::System.Data.DataColumn[] { this.tableDTMVendor.NameColumn }, new global::System.Data.DataColumn[] { this.tableDTMInfo.VendorColumn });
            this.tableDTMInfo.Constraints.Add(fkcDTMVendor_DTMInfo);
            // AcceptRejectRule.None means AcceptChanges or RejectChanges on a vendor row is not
            // passed on to its DTMInfo rows.
            fkcDTMVendor_DTMInfo.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            // Cascade delete: deleting the DTMVendor row "V1" deletes each DTMInfo row whose
            // Vendor is "V1". Through DTMInfo_DeviceType it then deletes those DTMs' device types,
            // and from there each device type's child rows.
            fkcDTMVendor_DTMInfo.DeleteRule = global::System.Data.Rule.Cascade;
            // Cascade update: renaming vendor "V1" to "V2" rewrites Vendor from "V1" to "V2" in
            // every matching DTMInfo row, so the link survives the rename.
            fkcDTMVendor_DTMInfo.UpdateRule = global::System.Data.Rule.Cascade;
            // DTMInfo.FdtVersionID must match an existing FdtVersion.FdtVersionID. With the
            // cascade rules below, deleting FdtVersion row 1 deletes each DTMInfo row whose
            // FdtVersionID is 1, and their device types with them.
            global::System.Data.ForeignKeyConstraint fkcFdtVersion_DTMInfo = new global::System.Data.ForeignKeyConstraint("FdtVersion_DTMInfo", new global::System.Data.DataColumn[] { this.tableFdtVersion.FdtVersionIDColumn }, new global::System.Data.DataColumn[] { this.tableDTMInfo.FdtVersionIDColumn });
            this.tableDTMInfo.Constraints.Add(fkcFdtVersion_DTMInfo);
            fkcFdtVersion_DTMInfo.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcFdtVersion_DTMInfo.DeleteRule = global::System.Data.Rule.Cascade;
            fkcFdtVersion_DTMInfo.UpdateRule = global::System.Data.Rule.Cascade;
            // DeviceType.Vendor must match a DeviceVendor.Name. Device vendors and DTM vendors
            // live in separate tables, so a name used in both places needs a row in each.
            global::System.Data.ForeignKeyConstraint fkcDeviceVendor_DeviceType = new global::System.Data.ForeignKeyConstraint("DeviceVendor_DeviceType", new global::System.Data.DataColumn[] { this.tableDeviceVendor.NameColumn }, new global::System.Data.DataColumn[] { this.tableDeviceType.VendorColumn });
            this.tableDeviceType.Constraints.Add(fkcDeviceVendor_DeviceType);
            fkcDeviceVendor_DeviceType.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcDeviceVendor_DeviceType.DeleteRule = global::System.Data.Rule.Cascade;
            fkcDeviceVendor_DeviceType.UpdateRule = global::System.Data.Rule.Cascade;
            // DeviceType.DTMType must match a DTMType.Type. Deleting the DTMType row "T" deletes
            // every device type whose DTMType is "T".
            global::System.Data.ForeignKeyConstraint fkcDTMType_DeviceType = new global::System.Data.ForeignKeyConstraint("DTMType_DeviceType", new global::System.Data.DataColumn[] { this.tableDTMType.TypeColumn }, new global::System.Data.DataColumn[] { this.tableDeviceType.DTMTypeColumn });
            this.tableDeviceType.Constraints.Add(fkcDTMType_DeviceType);
            fkcDTMType_DeviceType.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcDTMType_DeviceType.DeleteRule = global::System.Data.Rule.Cascade;
            fkcDTMType_DeviceType.UpdateRule = global::System.Data.Rule.Cascade;
            // DeviceType.FormatID must match a DataSetFormat.FormatID, compared as Guid values.
            global::System.Data.ForeignKeyConstraint fkcDataSetFormat_DeviceType = new global::System.Data.ForeignKeyConstraint("DataSetFormat_DeviceType", new global::System.Data.DataColumn[] { this.tableDataSetFormat.FormatIDColumn }, new global::System.Data.DataColumn[] { this.tableDeviceType.FormatIDColumn });
            this.tableDeviceType.Constraints.Add(fkcDataSetFormat_DeviceType);
            fkcDataSetFormat_DeviceType.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcDataSetFormat_DeviceType.DeleteRule = global::System.Data.Rule.Cascade;
            fkcDataSetFormat_DeviceType.UpdateRule = global::System.Data.Rule.Cascade;
            // DeviceType.DTMInfoID must match a DTMInfo.DTMInfoID. The DTMVendor and FdtVersion
            // cascades reach device types through this link.
            global::System.Data.ForeignKeyConstraint fkcDTMInfo_DeviceType = new global::System.Data.ForeignKeyConstraint("DTMInfo_DeviceType", new global::System.Data.DataColumn[] { this.tableDTMInfo.DTMInfoIDColumn }, new global::System.Data.DataColumn[] { this.tableDeviceType.DTMInfoIDColumn });
            this.tableDeviceType.Constraints.Add(fkcDTMInfo_DeviceType);
            fkcDTMInfo_DeviceType.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcDTMInfo_DeviceType.DeleteRule = global::System.Data.Rule.Cascade;
            fkcDTMInfo_DeviceType.UpdateRule = global::System.Data.Rule.Cascade;
            // The UiManifest DtmID is checked against the integer DTMInfo.DTMInfoID, not against
            // DTMInfo's string DtmID column. Deleting DTMInfo row 3 deletes the manifest rows
            // whose DtmID is 3.
            global::System.Data.ForeignKeyConstraint fkcDTMInfo_UiManifest = new global::System.Data.ForeignKeyConstraint("DTMInfo_UiManifest", new global::System.Data.DataColumn[] { this.tableDTMInfo.DTMInfoIDColumn }, new global::System.Data.DataColumn[] { this.tableUiManifest.DtmIDColumn });
            this.tableUiManifest.Constraints.Add(fkcDTMInfo_UiManifest);
            fkcDTMInfo_UiManifest.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcDTMInfo_UiManifest.DeleteRule = global::System.Data.Rule.Cascade;
            fkcDTMInfo_UiManifest.UpdateRule = global::System.Data.Rule.Cascade;
            // From here to the relations, each constraint but the Protocol and DataSetFormat ones
            // keys a child table to DeviceType.DeviceTypeID with cascading delete and update.
            // Example: deleting device type 7 deletes every classification, identification,
            // language, required-protocol, supported-protocol and supported-format row whose
            // DeviceTypeID is 7.
            global::System.Data.ForeignKeyConstraint fkcDeviceType_DeviceClassification = new global::System.Data.ForeignKeyConstraint("DeviceType_DeviceClassification", new global::System.Data.DataColumn[] { this.tableDeviceType.DeviceTypeIDColumn }, new global::System.Data.DataColumn[] { this.tableDeviceClassification.DeviceTypeIDColumn });
            this.tableDeviceClassification.Constraints.Add(fkcDeviceType_DeviceClassification);
            fkcDeviceType_DeviceClassification.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcDeviceType_DeviceClassification.DeleteRule = global::System.Data.Rule.Cascade;
            fkcDeviceType_DeviceClassification.UpdateRule = global::System.Data.Rule.Cascade;
            global::System.Data.ForeignKeyConstraint fkcDeviceType_DeviceIdentification = new global::System.Data.ForeignKeyConstraint("DeviceType_DeviceIdentification", new global::System.Data.DataColumn[] { this.tableDeviceType.DeviceTypeIDColumn }, new global::System.Data.DataColumn[] { this.tableDeviceIdentification.DeviceTypeIDColumn });
            this.tableDeviceIdentification.Constraints.Add(fkcDeviceType_DeviceIdentification);
            fkcDeviceType_DeviceIdentification.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcDeviceType_DeviceIdentification.DeleteRule = global::System.Data.Rule.Cascade;
            fkcDeviceType_DeviceIdentification.UpdateRule = global::System.Data.Rule.Cascade;
            global::System.Data.ForeignKeyConstraint fkcDeviceType_Languages = new global::System.Data.ForeignKeyConstraint("DeviceType_Languages", new global::System.Data.DataColumn[] { this.tableDeviceType.DeviceTypeIDColumn }, new global::System.Data.DataColumn[] { this.tableLanguages.DeviceTypeIDColumn });
            this.tableLanguages.Constraints.Add(fkcDeviceType_Languages);
            fkcDeviceType_Languages.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcDeviceType_Languages.DeleteRule = global::System.Data.Rule.Cascade;
            fkcDeviceType_Languages.UpdateRule = global::System.Data.Rule.Cascade;
            // RequiredProtocols rows have two parents. Deleting either the device type or the
            // protocol deletes the link row.
            global::System.Data.ForeignKeyConstraint fkcDeviceType_RequiredProtocols = new global::System.Data.ForeignKeyConstraint("DeviceType_RequiredProtocols", new global::System.Data.DataColumn[] { this.tableDeviceType.DeviceTypeIDColumn }, new global::System.Data.DataColumn[] { this.tableRequiredProtocols.DeviceTypeIDColumn });
            this.tableRequiredProtocols.Constraints.Add(fkcDeviceType_RequiredProtocols);
            fkcDeviceType_RequiredProtocols.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcDeviceType_RequiredProtocols.DeleteRule = global::System.Data.Rule.Cascade;
            fkcDeviceType_RequiredProtocols.UpdateRule = global::System.Data.Rule.Cascade;
            // RequiredProtocols.ProtocolID must match a Protocol.ProtocolID. Changing a protocol's
            // id rewrites it here by cascade.
            global::System.Data.ForeignKeyConstraint fkcProtocol_RequiredProtocols = new global::System.Data.ForeignKeyConstraint("Protocol_RequiredProtocols", new global::System.Data.DataColumn[] { this.tableProtocol.ProtocolIDColumn }, new global::System.Data.DataColumn[] { this.tableRequiredProtocols.ProtocolIDColumn });
            this.tableRequiredProtocols.Constraints.Add(fkcProtocol_RequiredProtocols);
            fkcProtocol_RequiredProtocols.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcProtocol_RequiredProtocols.DeleteRule = global::System.Data.Rule.Cascade;
            fkcProtocol_RequiredProtocols.UpdateRule = global::System.Data.Rule.Cascade;
            // SupportedProtocols.DeviceTypeID must match a DeviceType.DeviceTypeID.
            global::System.Data.ForeignKeyConstraint fkcDeviceType_SupportedProtocols = new global::System.Data.ForeignKeyConstraint("DeviceType_SupportedProtocols", new global::System.Data.DataColumn[] { this.tableDeviceType.DeviceTypeIDColumn }, new global::System.Data.DataColumn[] { this.tableSupportedProtocols.DeviceTypeIDColumn });
            this.tableSupportedProtocols.Constraints.Add(fkcDeviceType_SupportedProtocols);
            fkcDeviceType_SupportedProtocols.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcDeviceType_SupportedProtocols.DeleteRule = global::System.Data.Rule.Cascade;
            fkcDeviceType_SupportedProtocols.UpdateRule = global::System.Data.Rule.Cascade;
            // SupportedProtocols.ProtocolID must match a Protocol.ProtocolID.
            global::System.Data.ForeignKeyConstraint fkcProtocol_SupportedProtocols = new global::System.Data.ForeignKeyConstraint("Protocol_SupportedProtocols", new global::System.Data.DataColumn[] { this.tableProtocol.ProtocolIDColumn }, new global::System.Data.DataColumn[] { this.tableSupportedProtocols.ProtocolIDColumn });
            this.tableSupportedProtocols.Constraints.Add(fkcProtocol_SupportedProtocols);
            fkcProtocol_SupportedProtocols.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcProtocol_SupportedProtocols.DeleteRule = global::System.Data.Rule.Cascade;
            fkcProtocol_SupportedProtocols.UpdateRule = global::System.Data.Rule.Cascade;
            // SupportedDataSetFormats.DeviceTypeID must match a DeviceType.DeviceTypeID.
            global::System.Data.ForeignKeyConstraint fkcDeviceType_SupportedDataSetFormats = new global::System.Data.ForeignKeyConstraint("DeviceType_SupportedDataSetFormats", new global::System.Data.DataColumn[] { this.tableDeviceType.DeviceTypeIDColumn }, new global::System.Data.DataColumn[] { this.tableSupportedDataSetFormats.DeviceTypeIDColumn });
            this.tableSupportedDataSetFormats.Constraints.Add(fkcDeviceType_SupportedDataSetFormats);
            fkcDeviceType_SupportedDataSetFormats.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcDeviceType_SupportedDataSetFormats.DeleteRule = global::System.Data.Rule.Cascade;
            fkcDeviceType_SupportedDataSetFormats.UpdateRule = global::System.Data.Rule.Cascade;
            // SupportedDataSetFormats.FormatID must match DataSetFormat.FormatID. Deleting a
            // format deletes both the device types that use it (through DataSetFormat_DeviceType)
            // and these link rows.
            global::System.Data.ForeignKeyConstraint fkcDataSetFormat_SupportedDataSetFormats = new global::System.Data.ForeignKeyConstraint("DataSetFormat_SupportedDataSetFormats", new global::System.Data.DataColumn[] { this.tableDataSetFormat.FormatIDColumn }, new global::System.Data.DataColumn[] { this.tableSupportedDataSetFormats.FormatIDColumn });
            this.tableSupportedDataSetFormats.Constraints.Add(fkcDataSetFormat_SupportedDataSetFormats);
            fkcDataSetFormat_SupportedDataSetFormats.AcceptRejectRule = global::System.Data.AcceptRejectRule.None;
            fkcDataSetFormat_SupportedDataSetFormats.DeleteRule = global::System.Data.Rule.Cascade;
            fkcDataSetFormat_SupportedDataSetFormats.UpdateRule = global::System.Data.Rule.Cascade;
            // Relations are created with createConstraints false because the matching constraints
            // were already added above under the same names. Each relation adds only parent and
            // child navigation.
            this.relationDTMVendor_DTMInfo = new global::System.Data.DataRelation("DTMVendor_DTMInfo", new global::System.Data.DataColumn[] { this.tableDTMVendor.NameColumn }, new global::System.Data.DataColumn[] { this.tableDTMInfo.VendorColumn }, false);
            this.Relations.Add(this.relationDTMVendor_DTMInfo);
            this.relationFdtVersion_DTMInfo = new global::System.Data.DataRelation("FdtVersion_DTMInfo", new global::System.Data.DataColumn[] { this.tableFdtVersion.FdtVersionIDColumn }, new global::System.Data.DataColumn[] { this.tableDTMInfo.FdtVersionIDColumn }, false);
            this.Relations.Add(this.relationFdtVersion_DTMInfo);
            this.relationDeviceVendor_DeviceType = new global::System.Data.DataRelation("DeviceVendor_DeviceType", new global::System.Data.DataColumn[] { this.tableDeviceVendor.NameColumn }, new global::System.Data.DataColumn[] { this.tableDeviceType.VendorColumn }, false);
            this.Relations.Add(this.relationDeviceVendor_DeviceType);
            this.relationDTMType_DeviceType = new global::System.Data.DataRelation("DTMType_DeviceType", new global::System.Data.DataColumn[] { this.tableDTMType.TypeColumn }, new global::System.Data.DataColumn[] { this.tableDeviceType.DTMTypeColumn }, false);
            this.Relations.Add(this.relationDTMType_DeviceType);
            this.relationDataSetFormat_DeviceType = new global::System.Data.DataRelation("DataSetFormat_DeviceType", new global::System.Data.DataColumn[] { this.tableDataSetFormat.FormatIDColumn }, new global::System.Data.DataColumn[] { this.tableDeviceType.FormatIDColumn }, false);
            this.Relations.Add(this.relationDataSetFormat_DeviceType);
            this.relationDTMInfo_DeviceType = new global::System.Data.DataRelation("DTMInfo_DeviceType", new global::System.Data.DataColumn[] { this.tableDTMInfo.DTMInfoIDColumn }, new global::System.Data.DataColumn[] { this.tableDeviceType.DTMInfoIDColumn }, false);
            this.Relations.Add(this.relationDTMInfo_DeviceType);
            // This relation backs DTMInfoRow.GetUiManifestRows.
            this.relationDTMInfo_UiManifest = new global::System.Data.DataRelation("DTMInfo_UiManifest", new global::System.Data.DataColumn[] { this.tableDTMInfo.DTMInfoIDColumn }, new global::System.Data.DataColumn[] { this.tableUiManifest.DtmIDColumn }, false);
            this.Relations.Add(this.relationDTMInfo_UiManifest);
            this.relationDeviceType_DeviceClassification = new global::System.Data.DataRelation("DeviceType_DeviceClassification", new global::System.Data.DataColumn[] { this.tableDeviceType.DeviceTypeIDColumn }, new global::System.Data.DataColumn[] { this.tableDeviceClassification.DeviceTypeIDColumn }, false);
            this.Relations.Add(this.relationDeviceType_DeviceClassification);
            this.relationDeviceType_DeviceIdentification = new global::System.Data.DataRelation("DeviceType_DeviceIdentification", new global::System.Data.DataColumn[] { this.tableDeviceType.DeviceTypeIDColumn }, new global::System.Data.DataColumn[] { this.tableDeviceIdentification.DeviceTypeIDColumn }, false);
            this.Relations.Add(this.relationDeviceType_DeviceIdentification);
            this.relationDeviceType_Languages = new global::System.Data.DataRelation("DeviceType_Languages", new global::System.Data.DataColumn[] { this.tableDeviceType.DeviceTypeIDColumn }, new global::System.Data.DataColumn[] { this.tableLanguages.DeviceTypeIDColumn }, false);
            this.Relations.Add(this.relationDeviceType_Languages);
            this.relationDeviceType_RequiredProtocols = new global::System.Data.DataRelation("DeviceType_RequiredProtocols", new global::System.Data.DataColumn[] { this.tableDeviceType.DeviceTypeIDColumn }, new global::System.Data.DataColumn[] { this.tableRequiredProtocols.DeviceTypeIDColumn }, false);
            this.Relations.Add(this.relationDeviceType_RequiredProtocols);
            this.relationProtocol_RequiredProtocols = new global::System.Data.DataRelation("Protocol_RequiredProtocols", new global::System.Data.DataColumn[] { this.tableProtocol.ProtocolIDColumn }, new global::System.Data.DataColumn[] { this.tableRequiredProtocols.ProtocolIDColumn }, false);
            this.Relations.Add(this.relationProtocol_RequiredProtocols);
            this.relationDeviceType_SupportedProtocols = new global::System.Data.DataRelation("DeviceType_SupportedProtocols", new global::System.Data.DataColumn[] { this.tableDeviceType.DeviceTypeIDColumn }, new global::System.Data.DataColumn[] { this.tableSupportedProtocols.DeviceTypeIDColumn }, false);
            this.Relations.Add(this.relationDeviceType_SupportedProtocols);
            this.relationProtocol_SupportedProtocols = new global::System.Data.DataRelation("Protocol_SupportedProtocols", new global::System.Data.DataColumn[] { this.tableProtocol.ProtocolIDColumn }, new global::System.Data.DataColumn[] { this.tableSupportedProtocols.ProtocolIDColumn }, false);
            this.Relations.Add(this.relationProtocol_SupportedProtocols);
            this.relationDeviceType_SupportedDataSetFormats = new global::System.Data.DataRelation("DeviceType_SupportedDataSetFormats", new global::System.Data.DataColumn[] { this.tableDeviceType.DeviceTypeIDColumn }, new global::System.Data.DataColumn[] { this.tableSupportedDataSetFormats.DeviceTypeIDColumn }, false);
            this.Relations.Add(this.relationDeviceType_SupportedDataSetFormats);
            this.relationDataSetFormat_SupportedDataSetFormats = new global::System.Data.DataRelation("DataSetFormat_SupportedDataSetFormats", new global::System.Data.DataColumn[] { this.tableDataSetFormat.FormatIDColumn }, new global::System.Data.DataColumn[] { this.tableSupportedDataSetFormats.FormatIDColumn }, false);
            this.Relations.Add(this.relationDataSetFormat_SupportedDataSetFormats);
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class DTMVendorDataTable : global::System.Data.TypedTableBase<DTMVendorRow> {
            /// <summary>
            /// Column field bound to "Name", the table's only column and its primary key. The table
            /// is a list of unique, non-null vendor names that DTMInfo rows refer to.
            /// </summary>
            private global::System.Data.DataColumn nameColumn;

            /// <summary>
            /// Creates the table with its name and schema. InitClass runs inside BeginInit and
            /// EndInit, as the data set's own setup does.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMVendorDataTable() {
                this.TableName = "DTMVendor";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Serialization constructor. The base restores the table, then BindColumns points the
            /// column field at the restored "Name" column.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected DTMVendorDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            /// <summary>
            /// The Name column object, used by the row accessors and by the constraint and relation
            /// the data set builds on this table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn NameColumn {
                get { return this.nameColumn; }
            }

            /// <summary>
            /// Counts Rows, which still includes rows marked Deleted until their changes are
            /// accepted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            /// <summary>
            /// Row at a position in the table, cast to the typed row. An index outside 0 to Count-1
            /// throws.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMVendorRow this[int index] {
                get { return ((DTMVendorRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed events that the overrides below raise after the base DataTable events.
            /// Subscribers get the row already cast to DTMVendorRow.
            /// </summary>
            public event DTMVendorRowChangeEventHandler DTMVendorRowChanging;

            public event DTMVendorRowChangeEventHandler DTMVendorRowChanged;

            public event DTMVendorRowChangeEventHandler DTMVendorRowDeleting;

            public event DTMVendorRowChangeEventHandler DTMVendorRowDeleted;

            /// <summary>
            /// Adds a row obtained from NewDTMVendorRow. The non-null and unique rules on Name are
            /// checked at this point.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddDTMVendorRow(DTMVendorRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Creates, fills and adds a row in one call. A null Name leaves the column DBNull,
            /// which the column refuses. A name already present breaks the key. Comparison follows
            /// the data set's case sensitivity, which by default ignores case, so "V1" and "v1"
            /// collide.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMVendorRow AddDTMVendorRow(string Name) {
                DTMVendorRow rowDTMVendorRow = ((DTMVendorRow)(this.NewRow()));
                object[] columnValuesArray = new object[] { Name };
                rowDTMVendorRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowDTMVendorRow);
                return rowDTMVendorRow;
            }

            /// <summary>
            /// Looks up through the primary key set in InitClass. Returns null when no row has that
            /// name.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMVendorRow FindByName(string Name) {
                return ((DTMVendorRow)(this.Rows.Find(new object[] { Name })));
            }

            /// <summary>
            /// Copies the table's schema. BindColumns then points nameColumn at the copy's own
            /// column, not at this table's.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                DTMVendorDataTable cln = ((DTMVendorDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Lets the base class create a DTMVendorDataTable rather than a plain DataTable when
            /// it clones or copies this table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new DTMVendorDataTable();
            }

            /// <summary>
            /// Re-reads the column field by name. It is used after cloning or deserializing, when
            /// the column object differs from the one InitClass created. A missing "Name" column
            /// leaves the field null.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.nameColumn = base.Columns["Name"];
            }

            /// <summary>
            /// Defines the schema: one string column "Name", written as an XML element, made the
            /// primary key, required and unique.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.nameColumn = new global::System.Data.DataColumn("Name", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.nameColumn);
                // The third argument true makes this unique constraint the primary key, which
                // FindByName and Rows.Find depend on.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] { this.nameColumn }, true));
                // Required and unique together mean a row without a name, or with a name another
                // row already has, is refused on add or change.
                this.nameColumn.AllowDBNull = false;
                this.nameColumn.Unique = true;
            }

            /// <summary>
            /// Creates a detached row of the typed class. It belongs to no table's Rows until it is
            /// passed to AddDTMVendorRow.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMVendorRow NewDTMVendorRow() {
                return ((DTMVendorRow)(this.NewRow()));
            }

            /// <summary>
            /// Called by NewRow. Returning the typed row is what makes the casts to DTMVendorRow
            /// throughout this class succeed.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new DTMVendorRow(builder);
            }

            /// <summary>
            /// Tells the base class which element type to use for row arrays, so arrays from
            /// GetChildRows and similar calls can be cast to DTMVendorRow[].
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(DTMVendorRow);
            }

            /// <summary>
            /// Base handling and the untyped RowChanged event run first. The typed event follows
            /// only when it has subscribers.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.DTMVendorRowChanged != null)) {
                    this.DTMVendorRowChanged(this, new DTMVendorRowChangeEvent(((DTMVendorRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Same order for the notification raised before a change is applied.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.DTMVendorRowChanging != null)) {
                    this.DTMVendorRowChanging(this, new DTMVendorRowChangeEvent(((DTMVendorRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Raised once a deletion has been carried out, after the base handling.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.DTMVendorRowDeleted != null)) {
                    this.DTMVendorRowDeleted(this, new DTMVendorRowChangeEvent(((DTMVendorRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Raised before a deletion. Deleting a vendor also sets off the cascade to its DTMInfo
            /// rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.DTMVendorRowDeleting != null)) {
                    this.DTMVendorRowDeleting(this, new DTMVendorRowChangeEvent(((DTMVendorRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the row from the table at once rather than only marking it Deleted. The
            /// delete cascade on DTMVendor_DTMInfo applies to its DTMInfo rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveDTMVendorRow(DTMVendorRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class DTMVendorRow : global::System.Data.DataRow {
            /// <summary>
            /// The typed table, cached once in the constructor so each accessor reaches the column
            /// fields without casting Table again.
            /// </summary>
            private DTMVendorDataTable dTMVendorTable;

            /// <summary>
            /// Only the table's NewRowFromBuilder creates these rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal DTMVendorRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.dTMVendorTable = ((DTMVendorDataTable)(this.Table));
            }

            /// <summary>
            /// Reads DBNull as null instead of throwing. A row fresh from NewDTMVendorRow holds
            /// DBNull here until a name is set.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Name {
                get {
                    if (this.IsNameNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMVendorTable.NameColumn]));
                }
                set {
                    // Assigning a name that another row already has throws. Renaming a stored
                    // vendor cascades the new name into the Vendor column of its DTMInfo rows.
                    this[this.dTMVendorTable.NameColumn] = value;
                }
            }

            /// <summary>
            /// True while the name is DBNull, which for a row in the table can only be the case
            /// before it is added.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsNameNull() {
                return this.IsNull(this.dTMVendorTable.NameColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetNameNull() {
                // Stores DBNull, which the column refuses once the row is in the table, because
                // Name is required.
                this[this.dTMVendorTable.NameColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// Returns this vendor's DTMInfo rows through the DTMVendor_DTMInfo relation. When the
            /// table has no relation of that name, it returns an empty array, so callers never get
            /// null.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMInfoRow[] GetDTMInfoRows() {
                if ((this.Table.ChildRelations["DTMVendor_DTMInfo"] == null)) {
                    return new DTMInfoRow[0];
                }
                // The cast works because the child table's GetRowType makes the returned array a
                // DTMInfoRow[].
                return ((DTMInfoRow[])(base.GetChildRows(this.Table.ChildRelations["DTMVendor_DTMInfo"])));
            }
        }

        /// <summary>
        /// Carries a typed row and the DataRowAction (such as Add, Change or Delete) to the typed
        /// event handlers. Both values are fixed at construction.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class DTMVendorRowChangeEvent : global::System.EventArgs {
            private DTMVendorRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public DTMVendorRowChangeEvent(DTMVendorRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public DTMVendorRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class DeviceVendorDataTable : global::System.Data.TypedTableBase<DeviceVendorRow> {
            /// <summary>
            /// The Name column, the only column and the primary key. These names are what
            /// DeviceType.Vendor points at, kept apart from the DTM vendors in DTMVendor.
            /// </summary>
            private global::System.Data.DataColumn nameColumn;

            /// <summary>
            /// Creates the "DeviceVendor" table and its schema inside BeginInit and EndInit.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceVendorDataTable() {
                this.TableName = "DeviceVendor";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// After the base restores the table from serialized data, BindColumns ties nameColumn
            /// to the restored column.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected DeviceVendorDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn NameColumn {
                get { return this.nameColumn; }
            }

            /// <summary>
            /// Includes rows marked Deleted, since Rows keeps them until changes are accepted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceVendorRow this[int index] {
                get { return ((DeviceVendorRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed counterparts of the base row events, raised by the overrides below only when
            /// subscribed.
            /// </summary>
            public event DeviceVendorRowChangeEventHandler DeviceVendorRowChanging;

            public event DeviceVendorRowChangeEventHandler DeviceVendorRowChanged;

            public event DeviceVendorRowChangeEventHandler DeviceVendorRowDeleting;

            public event DeviceVendorRowChangeEventHandler DeviceVendorRowDeleted;

            /// <summary>
            /// The row must come from NewDeviceVendorRow of this table. A row that already belongs
            /// to a table is refused.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddDeviceVendorRow(DeviceVendorRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Builds the row from a single value array. Name lands in column 0. A null or repeated
            /// name makes Rows.Add throw, so nothing is added.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceVendorRow AddDeviceVendorRow(string Name) {
                DeviceVendorRow rowDeviceVendorRow = ((DeviceVendorRow)(this.NewRow()));
                object[] columnValuesArray = new object[] { Name };
                rowDeviceVendorRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowDeviceVendorRow);
                return rowDeviceVendorRow;
            }

            /// <summary>
            /// Returns the row whose Name equals the argument under the table's case rules, or
            /// null.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceVendorRow FindByName(string Name) {
                return ((DeviceVendorRow)(this.Rows.Find(new object[] { Name })));
            }

            /// <summary>
            /// The copy gets its own column objects, so nameColumn is re-read from it.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                DeviceVendorDataTable cln = ((DeviceVendorDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Used by the base Clone and Copy so they produce this typed table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new DeviceVendorDataTable();
            }

            /// <summary>
            /// Binds nameColumn to the column named "Name". It leaves the field null when the
            /// column is absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.nameColumn = base.Columns["Name"];
            }

            /// <summary>
            /// One required, unique string column that is also the primary key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.nameColumn = new global::System.Data.DataColumn("Name", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.nameColumn);
                // Sets the primary key, which enables FindByName.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] { this.nameColumn }, true));
                this.nameColumn.AllowDBNull = false;
                this.nameColumn.Unique = true;
            }

            /// <summary>
            /// Detached typed row, not yet in Rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceVendorRow NewDeviceVendorRow() {
                return ((DeviceVendorRow)(this.NewRow()));
            }

            /// <summary>
            /// Supplies DeviceVendorRow objects to NewRow, so casts of rows from this table are
            /// valid.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new DeviceVendorRow(builder);
            }

            /// <summary>
            /// Element type for row arrays, so GetChildRows results can be cast to
            /// DeviceVendorRow[].
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(DeviceVendorRow);
            }

            /// <summary>
            /// Untyped event first, then the typed DeviceVendorRowChanged when it has handlers.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.DeviceVendorRowChanged != null)) {
                    this.DeviceVendorRowChanged(this, new DeviceVendorRowChangeEvent(((DeviceVendorRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Called before a change or an add is applied to a row.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.DeviceVendorRowChanging != null)) {
                    this.DeviceVendorRowChanging(this, new DeviceVendorRowChangeEvent(((DeviceVendorRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Called after a row has been deleted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.DeviceVendorRowDeleted != null)) {
                    this.DeviceVendorRowDeleted(this, new DeviceVendorRowChangeEvent(((DeviceVendorRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Called before a row is deleted. The DeviceVendor_DeviceType cascade removes that
            /// vendor's device types.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.DeviceVendorRowDeleting != null)) {
                    this.DeviceVendorRowDeleting(this, new DeviceVendorRowChangeEvent(((DeviceVendorRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the row at once. Its device types, and their child rows in turn, go with it
            /// through the delete cascades.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveDeviceVendorRow(DeviceVendorRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class DeviceVendorRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached for the column accessors.
            /// </summary>
            private DeviceVendorDataTable deviceVendorTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal DeviceVendorRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.deviceVendorTable = ((DeviceVendorDataTable)(this.Table));
            }

            /// <summary>
            /// DBNull reads as null. A stored row cannot hold DBNull here, because the column is
            /// required.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Name {
                get {
                    if (this.IsNameNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceVendorTable.NameColumn]));
                }
                set {
                    // Renaming a device vendor rewrites DeviceType.Vendor in each of its device
                    // types through the update cascade.
                    this[this.deviceVendorTable.NameColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsNameNull() {
                return this.IsNull(this.deviceVendorTable.NameColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetNameNull() {
                // DBNull is refused for a row in the table, because the name is required.
                this[this.deviceVendorTable.NameColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// Device types whose Vendor equals this row's Name, or an empty array when the
            /// relation is absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow[] GetDeviceTypeRows() {
                if ((this.Table.ChildRelations["DeviceVendor_DeviceType"] == null)) {
                    return new DeviceTypeRow[0];
                }
                return ((DeviceTypeRow[])(base.GetChildRows(this.Table.ChildRelations["DeviceVendor_DeviceType"])));
            }
        }

        /// <summary>
        /// Event data for the DeviceVendor typed events: the row and the action applied to it.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class DeviceVendorRowChangeEvent : global::System.EventArgs {
            private DeviceVendorRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public DeviceVendorRowChangeEvent(DeviceVendorRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public DeviceVendorRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class DTMTypeDataTable : global::System.Data.TypedTableBase<DTMTypeRow> {
            /// <summary>
            /// The Type column, the only column and the primary key. Each DeviceType.DTMType string
            /// must be one of these values or DBNull.
            /// </summary>
            private global::System.Data.DataColumn typeColumn;

            /// <summary>
            /// Creates the "DTMType" table and its one-column schema.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMTypeDataTable() {
                this.TableName = "DTMType";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// BindColumns after deserialization points typeColumn at the restored "Type" column.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected DTMTypeDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn TypeColumn {
                get { return this.typeColumn; }
            }

            /// <summary>
            /// Row count, including rows still marked Deleted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMTypeRow this[int index] {
                get { return ((DTMTypeRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed row events, raised after the base events when handlers exist.
            /// </summary>
            public event DTMTypeRowChangeEventHandler DTMTypeRowChanging;

            public event DTMTypeRowChangeEventHandler DTMTypeRowChanged;

            public event DTMTypeRowChangeEventHandler DTMTypeRowDeleting;

            public event DTMTypeRowChangeEventHandler DTMTypeRowDeleted;

            /// <summary>
            /// Adds a row created by NewDTMTypeRow. A null or duplicate Type is refused here.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddDTMTypeRow(DTMTypeRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// One-call add. Example: AddDTMTypeRow("T") creates a row with Type "T". A second call
            /// with "T" throws, because Type is the key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMTypeRow AddDTMTypeRow(string Type) {
                DTMTypeRow rowDTMTypeRow = ((DTMTypeRow)(this.NewRow()));
                object[] columnValuesArray = new object[] { Type };
                rowDTMTypeRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowDTMTypeRow);
                return rowDTMTypeRow;
            }

            /// <summary>
            /// Key lookup on Type. Returns null for a type not in the table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMTypeRow FindByType(string Type) {
                return ((DTMTypeRow)(this.Rows.Find(new object[] { Type })));
            }

            /// <summary>
            /// The copied table gets its own Type column, so the field is rebound.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                DTMTypeDataTable cln = ((DTMTypeDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Makes the base Clone and Copy produce a DTMTypeDataTable.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new DTMTypeDataTable();
            }

            /// <summary>
            /// Re-reads typeColumn by name, leaving null when absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.typeColumn = base.Columns["Type"];
            }

            /// <summary>
            /// Schema: "Type" as a required, unique string key written as an XML element.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.typeColumn = new global::System.Data.DataColumn("Type", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.typeColumn);
                // Primary key constraint behind FindByType.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] { this.typeColumn }, true));
                this.typeColumn.AllowDBNull = false;
                this.typeColumn.Unique = true;
            }

            /// <summary>
            /// Detached typed row for AddDTMTypeRow.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMTypeRow NewDTMTypeRow() {
                return ((DTMTypeRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return DTMTypeRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new DTMTypeRow(builder);
            }

            /// <summary>
            /// Row arrays from this table are typed as DTMTypeRow[].
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(DTMTypeRow);
            }

            /// <summary>
            /// Raises the typed changed event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.DTMTypeRowChanged != null)) {
                    this.DTMTypeRowChanged(this, new DTMTypeRowChangeEvent(((DTMTypeRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Raises the typed changing event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.DTMTypeRowChanging != null)) {
                    this.DTMTypeRowChanging(this, new DTMTypeRowChangeEvent(((DTMTypeRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event, after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.DTMTypeRowDeleted != null)) {
                    this.DTMTypeRowDeleted(this, new DTMTypeRowChangeEvent(((DTMTypeRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event. Deleting a type cascades to the device types that use it.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.DTMTypeRowDeleting != null)) {
                    this.DTMTypeRowDeleting(this, new DTMTypeRowChangeEvent(((DTMTypeRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the row at once, together with the device types that refer to its Type.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveDTMTypeRow(DTMTypeRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class DTMTypeRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached in the constructor.
            /// </summary>
            private DTMTypeDataTable dTMTypeTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal DTMTypeRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.dTMTypeTable = ((DTMTypeDataTable)(this.Table));
            }

            /// <summary>
            /// Returns null for DBNull, which only a row not yet added can hold.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Type {
                get {
                    if (this.IsTypeNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMTypeTable.TypeColumn]));
                }
                set {
                    // Changing the type of a stored row rewrites DeviceType.DTMType in each
                    // matching device type.
                    this[this.dTMTypeTable.TypeColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsTypeNull() {
                return this.IsNull(this.dTMTypeTable.TypeColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetTypeNull() {
                // DBNull is refused once the row is in the table.
                this[this.dTMTypeTable.TypeColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// Device types of this DTM type, via DTMType_DeviceType, or an empty array when that
            /// relation is missing.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow[] GetDeviceTypeRows() {
                if ((this.Table.ChildRelations["DTMType_DeviceType"] == null)) {
                    return new DeviceTypeRow[0];
                }
                return ((DeviceTypeRow[])(base.GetChildRows(this.Table.ChildRelations["DTMType_DeviceType"])));
            }
        }

        /// <summary>
        /// Event data pairing a DTMTypeRow with its DataRowAction.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class DTMTypeRowChangeEvent : global::System.EventArgs {
            private DTMTypeRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public DTMTypeRowChangeEvent(DTMTypeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public DTMTypeRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class ProtocolDataTable : global::System.Data.TypedTableBase<ProtocolRow> {
            /// <summary>
            /// ProtocolID, a Guid primary key that RequiredProtocols and SupportedProtocols rows
            /// point at.
            /// </summary>
            private global::System.Data.DataColumn protocolIDColumn;
            /// <summary>
            /// Optional protocol name. It is not part of the key and may stay DBNull.
            /// </summary>
            private global::System.Data.DataColumn nameColumn;

            /// <summary>
            /// Creates the "Protocol" table with its two columns and key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public ProtocolDataTable() {
                this.TableName = "Protocol";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Serialization constructor. BindColumns restores both column fields from the restored
            /// table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected ProtocolDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn ProtocolIDColumn {
                get { return this.protocolIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn NameColumn {
                get { return this.nameColumn; }
            }

            /// <summary>
            /// Includes rows in the Deleted state until changes are accepted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public ProtocolRow this[int index] {
                get { return ((ProtocolRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed events raised by the overrides below when handlers are attached.
            /// </summary>
            public event ProtocolRowChangeEventHandler ProtocolRowChanging;

            public event ProtocolRowChangeEventHandler ProtocolRowChanged;

            public event ProtocolRowChangeEventHandler ProtocolRowDeleting;

            public event ProtocolRowChangeEventHandler ProtocolRowDeleted;

            /// <summary>
            /// Adds a row made by NewProtocolRow. ProtocolID must be set and must be unique.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddProtocolRow(ProtocolRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Values land in column order: ProtocolID at 0, Name at 1. A null Name is allowed and
            /// leaves DBNull. Repeating a ProtocolID throws.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public ProtocolRow AddProtocolRow(System.Guid ProtocolID, string Name) {
                ProtocolRow rowProtocolRow = ((ProtocolRow)(this.NewRow()));
                object[] columnValuesArray = new object[] { ProtocolID, Name };
                rowProtocolRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowProtocolRow);
                return rowProtocolRow;
            }

            /// <summary>
            /// Key lookup by Guid. Returns null when the id is unknown.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public ProtocolRow FindByProtocolID(System.Guid ProtocolID) {
                return ((ProtocolRow)(this.Rows.Find(new object[] { ProtocolID })));
            }

            /// <summary>
            /// The clone's column objects are new, so BindColumns re-reads both.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                ProtocolDataTable cln = ((ProtocolDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Lets the base Clone and Copy create a ProtocolDataTable.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new ProtocolDataTable();
            }

            /// <summary>
            /// Binds both column fields by name. Either is left null if the column is absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.protocolIDColumn = base.Columns["ProtocolID"];
                this.nameColumn = base.Columns["Name"];
            }

            /// <summary>
            /// ProtocolID is a Guid column, Name a string column, and both are written as XML
            /// elements.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.protocolIDColumn = new global::System.Data.DataColumn("ProtocolID", typeof(System.Guid), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.protocolIDColumn);
                this.nameColumn = new global::System.Data.DataColumn("Name", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.nameColumn);
                // Only ProtocolID is the key. Two protocols may share a name.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] { this.protocolIDColumn }, true));
                // A row without an id is refused, and ids must differ between rows.
                this.protocolIDColumn.AllowDBNull = false;
                this.protocolIDColumn.Unique = true;
            }

            /// <summary>
            /// Detached typed row.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public ProtocolRow NewProtocolRow() {
                return ((ProtocolRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return ProtocolRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new ProtocolRow(builder);
            }

            /// <summary>
            /// Typed element type for row arrays.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(ProtocolRow);
            }

            /// <summary>
            /// Typed changed event after the base handling.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.ProtocolRowChanged != null)) {
                    this.ProtocolRowChanged(this, new ProtocolRowChangeEvent(((ProtocolRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed changing event after the base handling.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.ProtocolRowChanging != null)) {
                    this.ProtocolRowChanging(this, new ProtocolRowChangeEvent(((ProtocolRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event after the base handling.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.ProtocolRowDeleted != null)) {
                    this.ProtocolRowDeleted(this, new ProtocolRowChangeEvent(((ProtocolRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event. Deleting a protocol cascades to its required and supported
            /// link rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.ProtocolRowDeleting != null)) {
                    this.ProtocolRowDeleting(this, new ProtocolRowChangeEvent(((ProtocolRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the protocol at once, together with its RequiredProtocols and
            /// SupportedProtocols rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveProtocolRow(ProtocolRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class ProtocolRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached at construction.
            /// </summary>
            private ProtocolDataTable protocolTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal ProtocolRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.protocolTable = ((ProtocolDataTable)(this.Table));
            }

            /// <summary>
            /// Reads the Guid. A value that is DBNull cannot be cast, so the getter reports it as a
            /// StrongTypingException. Call IsProtocolIDNull first on a row that may be unset.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public System.Guid ProtocolID {
                get {
                    // Casting DBNull to Guid throws InvalidCastException, which the catch below
                    // turns into the typed exception.
                    try {
                        return ((System.Guid)(this[this.protocolTable.ProtocolIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ProtocolID\' in table \'Protocol\' is DBNull.", e);
                    }
                }
                set {
                    // Changing the id of a stored protocol cascades the new Guid to its link rows.
                    this[this.protocolTable.ProtocolIDColumn] = value;
                }
            }

            /// <summary>
            /// Name reads as null when DBNull, because Name is optional.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Name {
                get {
                    if (this.IsNameNull()) {
                        return null;
                    }
                    return ((string)(this[this.protocolTable.NameColumn]));
                }
                set {
                    this[this.protocolTable.NameColumn] = value;
                }
            }

            /// <summary>
            /// True while ProtocolID is DBNull, for example on a row from NewProtocolRow before it
            /// is filled.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsProtocolIDNull() {
                return this.IsNull(this.protocolTable.ProtocolIDColumn);
            }

            /// <summary>
            /// DBNull is refused once the row is in the table, because the key is required.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetProtocolIDNull() {
                this[this.protocolTable.ProtocolIDColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsNameNull() {
                return this.IsNull(this.protocolTable.NameColumn);
            }

            /// <summary>
            /// Clears the optional name.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetNameNull() {
                this[this.protocolTable.NameColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// Link rows naming this protocol as required, or an empty array when the relation is
            /// absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public RequiredProtocolsRow[] GetRequiredProtocolsRows() {
                if ((this.Table.ChildRelations["Protocol_RequiredProtocols"] == null)) {
                    return new RequiredProtocolsRow[0];
                }
                return ((RequiredProtocolsRow[])(base.GetChildRows(this.Table.ChildRelations["Protocol_RequiredProtocols"])));
            }

            /// <summary>
            /// Link rows naming this protocol as supported, through Protocol_SupportedProtocols.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedProtocolsRow[] GetSupportedProtocolsRows() {
                if ((this.Table.ChildRelations["Protocol_SupportedProtocols"] == null)) {
                    return new SupportedProtocolsRow[0];
                }
                return ((SupportedProtocolsRow[])(base.GetChildRows(this.Table.ChildRelations["Protocol_SupportedProtocols"])));
            }
        }

        /// <summary>
        /// Event data pairing a ProtocolRow with its action.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class ProtocolRowChangeEvent : global::System.EventArgs {
            private ProtocolRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public ProtocolRowChangeEvent(ProtocolRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public ProtocolRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class FdtVersionDataTable : global::System.Data.TypedTableBase<FdtVersionRow> {
            /// <summary>
            /// Auto-numbered primary key that DTMInfo rows point at.
            /// </summary>
            private global::System.Data.DataColumn fdtVersionIDColumn;
            /// <summary>
            /// Major, Minor, Build and Revision are optional integers, each of which may be DBNull
            /// independently.
            /// </summary>
            private global::System.Data.DataColumn majorColumn;
            private global::System.Data.DataColumn minorColumn;
            private global::System.Data.DataColumn buildColumn;
            private global::System.Data.DataColumn revisionColumn;

            /// <summary>
            /// Creates the "FdtVersion" table with its five integer columns.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public FdtVersionDataTable() {
                this.TableName = "FdtVersion";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Rebinds all five column fields after the base restores the table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected FdtVersionDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn FdtVersionIDColumn {
                get { return this.fdtVersionIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn MajorColumn {
                get { return this.majorColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn MinorColumn {
                get { return this.minorColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn BuildColumn {
                get { return this.buildColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn RevisionColumn {
                get { return this.revisionColumn; }
            }

            /// <summary>
            /// Includes deleted rows still held in Rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public FdtVersionRow this[int index] {
                get { return ((FdtVersionRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed events raised after the base events.
            /// </summary>
            public event FdtVersionRowChangeEventHandler FdtVersionRowChanging;

            public event FdtVersionRowChangeEventHandler FdtVersionRowChanged;

            public event FdtVersionRowChangeEventHandler FdtVersionRowDeleting;

            public event FdtVersionRowChangeEventHandler FdtVersionRowDeleted;

            /// <summary>
            /// Adds a row from NewFdtVersionRow. FdtVersionID receives its automatic value if it
            /// was not set.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddFdtVersionRow(FdtVersionRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Adds one version row and returns it so its generated id can be read.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public FdtVersionRow AddFdtVersionRow(int Major, int Minor, int Build, int Revision) {
                FdtVersionRow rowFdtVersionRow = ((FdtVersionRow)(this.NewRow()));
                // The null in slot 0 makes the row take FdtVersionID from auto-increment. Example:
                // on an empty table, AddFdtVersionRow(1, 2, 3, 4) gives ID 1 and the next call
                // gives ID 2.
                object[] columnValuesArray = new object[] { null, Major, Minor, Build, Revision };
                rowFdtVersionRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowFdtVersionRow);
                return rowFdtVersionRow;
            }

            /// <summary>
            /// Lookup by the generated id. Returns null when absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public FdtVersionRow FindByFdtVersionID(int FdtVersionID) {
                return ((FdtVersionRow)(this.Rows.Find(new object[] { FdtVersionID })));
            }

            /// <summary>
            /// Rebinds the five column fields on the copy.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                FdtVersionDataTable cln = ((FdtVersionDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Lets the base Clone and Copy create an FdtVersionDataTable.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new FdtVersionDataTable();
            }

            /// <summary>
            /// Binds each column field by name. Any missing column leaves its field null.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.fdtVersionIDColumn = base.Columns["FdtVersionID"];
                this.majorColumn = base.Columns["Major"];
                this.minorColumn = base.Columns["Minor"];
                this.buildColumn = base.Columns["Build"];
                this.revisionColumn = base.Columns["Revision"];
            }

            /// <summary>
            /// Defines the five integer columns, then the key and auto-numbering on FdtVersionID.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.fdtVersionIDColumn = new global::System.Data.DataColumn("FdtVersionID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.fdtVersionIDColumn);
                this.majorColumn = new global::System.Data.DataColumn("Major", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.majorColumn);
                this.minorColumn = new global::System.Data.DataColumn("Minor", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.minorColumn);
                this.buildColumn = new global::System.Data.DataColumn("Build", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.buildColumn);
                this.revisionColumn = new global::System.Data.DataColumn("Revision", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.revisionColumn);
                // FdtVersionID becomes the primary key, which FindByFdtVersionID relies on.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] { this.fdtVersionIDColumn }, true));
                this.fdtVersionIDColumn.AllowDBNull = false;
                this.fdtVersionIDColumn.Unique = true;
                // Auto-increment with seed 1 and the default step of 1, so new rows get 1, 2, 3
                // and so on.
                this.fdtVersionIDColumn.AutoIncrement = true;
                this.fdtVersionIDColumn.AutoIncrementSeed = 1;
            }

            /// <summary>
            /// Detached typed row. Its FdtVersionID is assigned by auto-increment when the row is
            /// created.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public FdtVersionRow NewFdtVersionRow() {
                return ((FdtVersionRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return FdtVersionRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new FdtVersionRow(builder);
            }

            /// <summary>
            /// Row arrays from this table are FdtVersionRow[].
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(FdtVersionRow);
            }

            /// <summary>
            /// Typed changed event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.FdtVersionRowChanged != null)) {
                    this.FdtVersionRowChanged(this, new FdtVersionRowChangeEvent(((FdtVersionRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed changing event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.FdtVersionRowChanging != null)) {
                    this.FdtVersionRowChanging(this, new FdtVersionRowChangeEvent(((FdtVersionRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.FdtVersionRowDeleted != null)) {
                    this.FdtVersionRowDeleted(this, new FdtVersionRowChangeEvent(((FdtVersionRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event. Deleting a version cascades to the DTMInfo rows that use it.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.FdtVersionRowDeleting != null)) {
                    this.FdtVersionRowDeleting(this, new FdtVersionRowChangeEvent(((FdtVersionRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the row at once, with its DTMInfo rows and their device types.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveFdtVersionRow(FdtVersionRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class FdtVersionRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached for column access.
            /// </summary>
            private FdtVersionDataTable fdtVersionTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal FdtVersionRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.fdtVersionTable = ((FdtVersionDataTable)(this.Table));
            }

            /// <summary>
            /// The key is never DBNull in a stored row, but a detached row could hold it, and the
            /// getter then throws StrongTypingException.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int FdtVersionID {
                get {
                    try {
                        return ((int)(this[this.fdtVersionTable.FdtVersionIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FdtVersionID\' in table \'FdtVersion\' is DBNull.", e);
                    }
                }
                set {
                    // Changing the id of a stored row cascades to DTMInfo.FdtVersionID.
                    this[this.fdtVersionTable.FdtVersionIDColumn] = value;
                }
            }

            /// <summary>
            /// Throws StrongTypingException when Major is DBNull. Check IsMajorNull first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Major {
                get {
                    try {
                        return ((int)(this[this.fdtVersionTable.MajorColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Major\' in table \'FdtVersion\' is DBNull.", e);
                    }
                }
                set {
                    this[this.fdtVersionTable.MajorColumn] = value;
                }
            }

            /// <summary>
            /// Same contract as Major: check IsMinorNull before reading.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Minor {
                get {
                    try {
                        return ((int)(this[this.fdtVersionTable.MinorColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Minor\' in table \'FdtVersion\' is DBNull.", e);
                    }
                }
                set {
                    this[this.fdtVersionTable.MinorColumn] = value;
                }
            }

            /// <summary>
            /// Check IsBuildNull before reading. A DBNull value throws.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Build {
                get {
                    try {
                        return ((int)(this[this.fdtVersionTable.BuildColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Build\' in table \'FdtVersion\' is DBNull.", e);
                    }
                }
                set {
                    this[this.fdtVersionTable.BuildColumn] = value;
                }
            }

            /// <summary>
            /// Check IsRevisionNull before reading. A DBNull value throws.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Revision {
                get {
                    try {
                        return ((int)(this[this.fdtVersionTable.RevisionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Revision\' in table \'FdtVersion\' is DBNull.", e);
                    }
                }
                set {
                    this[this.fdtVersionTable.RevisionColumn] = value;
                }
            }

            /// <summary>
            /// True when Major is unset. The column allows DBNull.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsMajorNull() {
                return this.IsNull(this.fdtVersionTable.MajorColumn);
            }

            /// <summary>
            /// Clears Major. This is allowed, because only FdtVersionID is required.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetMajorNull() {
                this[this.fdtVersionTable.MajorColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsMinorNull() {
                return this.IsNull(this.fdtVersionTable.MinorColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetMinorNull() {
                this[this.fdtVersionTable.MinorColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsBuildNull() {
                return this.IsNull(this.fdtVersionTable.BuildColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetBuildNull() {
                this[this.fdtVersionTable.BuildColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsRevisionNull() {
                return this.IsNull(this.fdtVersionTable.RevisionColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetRevisionNull() {
                this[this.fdtVersionTable.RevisionColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// DTMInfo rows stored against this version, or an empty array when the relation is
            /// absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMInfoRow[] GetDTMInfoRows() {
                if ((this.Table.ChildRelations["FdtVersion_DTMInfo"] == null)) {
                    return new DTMInfoRow[0];
                }
                return ((DTMInfoRow[])(base.GetChildRows(this.Table.ChildRelations["FdtVersion_DTMInfo"])));
            }
        }

        /// <summary>
        /// Event data pairing an FdtVersionRow with its action.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class FdtVersionRowChangeEvent : global::System.EventArgs {
            private FdtVersionRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public FdtVersionRowChangeEvent(FdtVersionRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public FdtVersionRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class DataSetFormatDataTable : global::System.Data.TypedTableBase<DataSetFormatRow> {
            /// <summary>
            /// FormatID, a Guid primary key referred to by DeviceType and SupportedDataSetFormats.
            /// </summary>
            private global::System.Data.DataColumn formatIDColumn;
            /// <summary>
            /// Optional text describing the format. It is not part of the key.
            /// </summary>
            private global::System.Data.DataColumn descriptionColumn;

            /// <summary>
            /// Creates the "DataSetFormat" table with its two columns.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DataSetFormatDataTable() {
                this.TableName = "DataSetFormat";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Rebinds both column fields after the base restores the table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected DataSetFormatDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn FormatIDColumn {
                get { return this.formatIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DescriptionColumn {
                get { return this.descriptionColumn; }
            }

            /// <summary>
            /// Includes rows in the Deleted state.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DataSetFormatRow this[int index] {
                get { return ((DataSetFormatRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed row events, raised when handlers exist.
            /// </summary>
            public event DataSetFormatRowChangeEventHandler DataSetFormatRowChanging;

            public event DataSetFormatRowChangeEventHandler DataSetFormatRowChanged;

            public event DataSetFormatRowChangeEventHandler DataSetFormatRowDeleting;

            public event DataSetFormatRowChangeEventHandler DataSetFormatRowDeleted;

            /// <summary>
            /// Adds a row from NewDataSetFormatRow. FormatID must be set and unique.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddDataSetFormatRow(DataSetFormatRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// FormatID goes to column 0 and Description to column 1. A repeated FormatID makes
            /// Rows.Add throw.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DataSetFormatRow AddDataSetFormatRow(System.Guid FormatID, string Description) {
                DataSetFormatRow rowDataSetFormatRow = ((DataSetFormatRow)(this.NewRow()));
                object[] columnValuesArray = new object[] { FormatID, Description };
                rowDataSetFormatRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowDataSetFormatRow);
                return rowDataSetFormatRow;
            }

            /// <summary>
            /// Lookup by FormatID. Returns null for an unknown Guid.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DataSetFormatRow FindByFormatID(System.Guid FormatID) {
                return ((DataSetFormatRow)(this.Rows.Find(new object[] { FormatID })));
            }

            /// <summary>
            /// Rebinds both fields on the copy.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                DataSetFormatDataTable cln = ((DataSetFormatDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Lets the base Clone and Copy create a DataSetFormatDataTable.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new DataSetFormatDataTable();
            }

            /// <summary>
            /// Binds both column fields by name, leaving null for a missing column.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.formatIDColumn = base.Columns["FormatID"];
                this.descriptionColumn = base.Columns["Description"];
            }

            /// <summary>
            /// A Guid key column and a string description, both written as XML elements.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.formatIDColumn = new global::System.Data.DataColumn("FormatID", typeof(System.Guid), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.formatIDColumn);
                this.descriptionColumn = new global::System.Data.DataColumn("Description", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.descriptionColumn);
                // FormatID becomes the primary key behind FindByFormatID.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] { this.formatIDColumn }, true));
                this.formatIDColumn.AllowDBNull = false;
                this.formatIDColumn.Unique = true;
            }

            /// <summary>
            /// Detached typed row.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DataSetFormatRow NewDataSetFormatRow() {
                return ((DataSetFormatRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return DataSetFormatRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new DataSetFormatRow(builder);
            }

            /// <summary>
            /// Row arrays are DataSetFormatRow[].
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(DataSetFormatRow);
            }

            /// <summary>
            /// Typed changed event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.DataSetFormatRowChanged != null)) {
                    this.DataSetFormatRowChanged(this, new DataSetFormatRowChangeEvent(((DataSetFormatRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed changing event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.DataSetFormatRowChanging != null)) {
                    this.DataSetFormatRowChanging(this, new DataSetFormatRowChangeEvent(((DataSetFormatRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.DataSetFormatRowDeleted != null)) {
                    this.DataSetFormatRowDeleted(this, new DataSetFormatRowChangeEvent(((DataSetFormatRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event. Deleting a format cascades to the device types and support
            /// rows that name it.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.DataSetFormatRowDeleting != null)) {
                    this.DataSetFormatRowDeleting(this, new DataSetFormatRowChangeEvent(((DataSetFormatRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the format at once, along with each DeviceType and SupportedDataSetFormats
            /// row that refers to it.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveDataSetFormatRow(DataSetFormatRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class DataSetFormatRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached at construction.
            /// </summary>
            private DataSetFormatDataTable dataSetFormatTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal DataSetFormatRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.dataSetFormatTable = ((DataSetFormatDataTable)(this.Table));
            }

            /// <summary>
            /// Throws StrongTypingException when FormatID is DBNull, which is possible only before
            /// the row is added.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public System.Guid FormatID {
                get {
                    try {
                        return ((System.Guid)(this[this.dataSetFormatTable.FormatIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FormatID\' in table \'DataSetFormat\' is DBNull.", e);
                    }
                }
                set {
                    // Changing the Guid of a stored format cascades to DeviceType.FormatID and
                    // SupportedDataSetFormats.FormatID.
                    this[this.dataSetFormatTable.FormatIDColumn] = value;
                }
            }

            /// <summary>
            /// Optional. DBNull reads as null.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Description {
                get {
                    if (this.IsDescriptionNull()) {
                        return null;
                    }
                    return ((string)(this[this.dataSetFormatTable.DescriptionColumn]));
                }
                set {
                    this[this.dataSetFormatTable.DescriptionColumn] = value;
                }
            }

            /// <summary>
            /// True while the key has not been set.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsFormatIDNull() {
                return this.IsNull(this.dataSetFormatTable.FormatIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetFormatIDNull() {
                // Refused once the row is in the table, because FormatID is required.
                this[this.dataSetFormatTable.FormatIDColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDescriptionNull() {
                return this.IsNull(this.dataSetFormatTable.DescriptionColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDescriptionNull() {
                this[this.dataSetFormatTable.DescriptionColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// Device types using this format, via DataSetFormat_DeviceType, or an empty array.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow[] GetDeviceTypeRows() {
                if ((this.Table.ChildRelations["DataSetFormat_DeviceType"] == null)) {
                    return new DeviceTypeRow[0];
                }
                return ((DeviceTypeRow[])(base.GetChildRows(this.Table.ChildRelations["DataSetFormat_DeviceType"])));
            }

            /// <summary>
            /// Support entries naming this format, via DataSetFormat_SupportedDataSetFormats.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedDataSetFormatsRow[] GetSupportedDataSetFormatsRows() {
                if ((this.Table.ChildRelations["DataSetFormat_SupportedDataSetFormats"] == null)) {
                    return new SupportedDataSetFormatsRow[0];
                }
                return ((SupportedDataSetFormatsRow[])(base.GetChildRows(this.Table.ChildRelations["DataSetFormat_SupportedDataSetFormats"])));
            }
        }

        /// <summary>
        /// Event data pairing a DataSetFormatRow with its action.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class DataSetFormatRowChangeEvent : global::System.EventArgs {
            private DataSetFormatRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public DataSetFormatRowChangeEvent(DataSetFormatRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public DataSetFormatRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class DTMInfoDataTable : global::System.Data.TypedTableBase<DTMInfoRow> {
            /// <summary>
            /// Auto-numbered key of a DTM row, and the parent key for DeviceType.DTMInfoID and
            /// UiManifest.DtmID.
            /// </summary>
            private global::System.Data.DataColumn dTMInfoIDColumn;
            /// <summary>
            /// Name, Version and Date are free strings. None of them is constrained.
            /// </summary>
            private global::System.Data.DataColumn nameColumn;
            private global::System.Data.DataColumn versionColumn;
            private global::System.Data.DataColumn dateColumn;
            /// <summary>
            /// Vendor holds a DTMVendor name. The DTMVendor_DTMInfo constraint checks it when it is
            /// not DBNull.
            /// </summary>
            private global::System.Data.DataColumn vendorColumn;
            /// <summary>
            /// ProgID, FDTXML and DtmInfoBuilderRef are plain strings with no checks in this
            /// schema.
            /// </summary>
            private global::System.Data.DataColumn progIDColumn;
            private global::System.Data.DataColumn fDTXMLColumn;
            private global::System.Data.DataColumn dtmInfoBuilderRefColumn;
            /// <summary>
            /// Integer link to FdtVersion.FdtVersionID, checked by FdtVersion_DTMInfo.
            /// </summary>
            private global::System.Data.DataColumn fdtVersionIDColumn;
            /// <summary>
            /// A string DtmID, separate from the integer DTMInfoID. The UiManifest link uses
            /// DTMInfoID, not this column.
            /// </summary>
            private global::System.Data.DataColumn dtmIDColumn;
            /// <summary>
            /// DtmInitData, DtmRootPath, FDTXmlType and CustomAttributes are optional strings.
            /// </summary>
            private global::System.Data.DataColumn dtmInitDataColumn;
            private global::System.Data.DataColumn dtmRootPathColumn;
            private global::System.Data.DataColumn fDTXmlTypeColumn;
            private global::System.Data.DataColumn customAttributesColumn;

            /// <summary>
            /// Creates the "DTMInfo" table with its fourteen columns.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMInfoDataTable() {
                this.TableName = "DTMInfo";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Rebinds all fourteen column fields once the base restores the table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected DTMInfoDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DTMInfoIDColumn {
                get { return this.dTMInfoIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn NameColumn {
                get { return this.nameColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn VersionColumn {
                get { return this.versionColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DateColumn {
                get { return this.dateColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn VendorColumn {
                get { return this.vendorColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn ProgIDColumn {
                get { return this.progIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn FDTXMLColumn {
                get { return this.fDTXMLColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DtmInfoBuilderRefColumn {
                get { return this.dtmInfoBuilderRefColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn FdtVersionIDColumn {
                get { return this.fdtVersionIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DtmIDColumn {
                get { return this.dtmIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DtmInitDataColumn {
                get { return this.dtmInitDataColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DtmRootPathColumn {
                get { return this.dtmRootPathColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn FDTXmlTypeColumn {
                get { return this.fDTXmlTypeColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn CustomAttributesColumn {
                get { return this.customAttributesColumn; }
            }

            /// <summary>
            /// Includes rows marked Deleted until changes are accepted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMInfoRow this[int index] {
                get { return ((DTMInfoRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed row events raised after the base ones.
            /// </summary>
            public event DTMInfoRowChangeEventHandler DTMInfoRowChanging;

            public event DTMInfoRowChangeEventHandler DTMInfoRowChanged;

            public event DTMInfoRowChangeEventHandler DTMInfoRowDeleting;

            public event DTMInfoRowChangeEventHandler DTMInfoRowDeleted;

            /// <summary>
            /// Adds a row from NewDTMInfoRow. Vendor and FdtVersionID, when not DBNull, must match
            /// existing parent rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddDTMInfoRow(DTMInfoRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Builds a DTM row from values and optional parent rows. Parent rows supply the link
            /// values, so a null parent leaves that link DBNull and unchecked. CustomAttributes is
            /// not a parameter and starts as DBNull.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMInfoRow AddDTMInfoRow(string Name, string Version, string Date, DTMVendorRow parentDTMVendorRowByDTMVendor_DTMInfo, string ProgID, string FDTXML, string DtmInfoBuilderRef, FdtVersionRow parentFdtVersionRowByFdtVersion_DTMInfo, string DtmID, string DtmInitData, string DtmRootPath, string FDTXmlType) {
                DTMInfoRow rowDTMInfoRow = ((DTMInfoRow)(this.NewRow()));
                // The array follows column order. Slot 0 (DTMInfoID) is null so auto-increment
                // assigns it. Slots 4 (Vendor) and 8 (FdtVersionID) wait for the parent rows. Slot
                // 13 (CustomAttributes) stays null.
                object[] columnValuesArray = new object[] { null, Name, Version, Date, null, ProgID, FDTXML, DtmInfoBuilderRef, null, DtmID, DtmInitData, DtmRootPath, FDTXmlType, null };
                // Copies the parent's first column, its Name. Example: a DTMVendor row "V1" puts
                // "V1" into Vendor.
                if ((parentDTMVendorRowByDTMVendor_DTMInfo != null)) {
                    columnValuesArray[4] = parentDTMVendorRowByDTMVendor_DTMInfo[0];
                }
                // Copies the parent's first column, its FdtVersionID. Example: a version row with
                // id 2 puts 2 into FdtVersionID.
                if ((parentFdtVersionRowByFdtVersion_DTMInfo != null)) {
                    columnValuesArray[8] = parentFdtVersionRowByFdtVersion_DTMInfo[0];
                }
                // Setting ItemArray checks each value against its column. Null entries take the
                // column default, or the next auto-increment value for DTMInfoID.
                rowDTMInfoRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowDTMInfoRow);
                return rowDTMInfoRow;
            }

            /// <summary>
            /// Lookup by the generated DTMInfoID. Returns null when absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMInfoRow FindByDTMInfoID(int DTMInfoID) {
                return ((DTMInfoRow)(this.Rows.Find(new object[] { DTMInfoID })));
            }

            /// <summary>
            /// Rebinds the column fields of the copy.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                DTMInfoDataTable cln = ((DTMInfoDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Makes base Clone and Copy create a DTMInfoDataTable.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new DTMInfoDataTable();
            }

            /// <summary>
            /// Binds each field to the column of the same name, leaving null for any missing
            /// column.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.dTMInfoIDColumn = base.Columns["DTMInfoID"];
                this.nameColumn = base.Columns["Name"];
                this.versionColumn = base.Columns["Version"];
                this.dateColumn = base.Columns["Date"];
                this.vendorColumn = base.Columns["Vendor"];
                this.progIDColumn = base.Columns["ProgID"];
                this.fDTXMLColumn = base.Columns["FDTXML"];
                this.dtmInfoBuilderRefColumn = base.Columns["DtmInfoBuilderRef"];
                this.fdtVersionIDColumn = base.Columns["FdtVersionID"];
                this.dtmIDColumn = base.Columns["DtmID"];
                this.dtmInitDataColumn = base.Columns["DtmInitData"];
                this.dtmRootPathColumn = base.Columns["DtmRootPath"];
                this.fDTXmlTypeColumn = base.Columns["FDTXmlType"];
                this.customAttributesColumn = base.Columns["CustomAttributes"];
            }

            /// <summary>
            /// Adds the fourteen columns in the order that AddDTMInfoRow's value array depends on,
            /// then makes DTMInfoID an auto-numbered key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.dTMInfoIDColumn = new global::System.Data.DataColumn("DTMInfoID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.dTMInfoIDColumn);
                this.nameColumn = new global::System.Data.DataColumn("Name", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.nameColumn);
                this.versionColumn = new global::System.Data.DataColumn("Version", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.versionColumn);
                this.dateColumn = new global::System.Data.DataColumn("Date", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.dateColumn);
                this.vendorColumn = new global::System.Data.DataColumn("Vendor", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.vendorColumn);
                this.progIDColumn = new global::System.Data.DataColumn("ProgID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.progIDColumn);
                this.fDTXMLColumn = new global::System.Data.DataColumn("FDTXML", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.fDTXMLColumn);
                this.dtmInfoBuilderRefColumn = new global::System.Data.DataColumn("DtmInfoBuilderRef", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.dtmInfoBuilderRefColumn);
                this.fdtVersionIDColumn = new global::System.Data.DataColumn("FdtVersionID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.fdtVersionIDColumn);
                this.dtmIDColumn = new global::System.Data.DataColumn("DtmID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.dtmIDColumn);
                this.dtmInitDataColumn = new global::System.Data.DataColumn("DtmInitData", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.dtmInitDataColumn);
                this.dtmRootPathColumn = new global::System.Data.DataColumn("DtmRootPath", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.dtmRootPathColumn);
                this.fDTXmlTypeColumn = new global::System.Data.DataColumn("FDTXmlType", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.fDTXmlTypeColumn);
                this.customAttributesColumn = new global::System.Data.DataColumn("CustomAttributes", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.customAttributesColumn);
                // DTMInfoID becomes the primary key behind FindByDTMInfoID.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] { this.dTMInfoIDColumn }, true));
                this.dTMInfoIDColumn.AllowDBNull = false;
                this.dTMInfoIDColumn.Unique = true;
                // Auto-increment starts at 1 and steps by 1. Example: three rows added to an empty
                // table get 1, 2 and 3.
                this.dTMInfoIDColumn.AutoIncrement = true;
                this.dTMInfoIDColumn.AutoIncrementSeed = 1;
            }

            /// <summary>
            /// Detached typed row with its DTMInfoID already drawn from auto-increment.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMInfoRow NewDTMInfoRow() {
                return ((DTMInfoRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return DTMInfoRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new DTMInfoRow(builder);
            }

            /// <summary>
            /// Row arrays are DTMInfoRow[], which lets the vendor and version rows cast their child
            /// arrays.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(DTMInfoRow);
            }

            /// <summary>
            /// Typed changed event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.DTMInfoRowChanged != null)) {
                    this.DTMInfoRowChanged(this, new DTMInfoRowChangeEvent(((DTMInfoRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed changing event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.DTMInfoRowChanging != null)) {
                    this.DTMInfoRowChanging(this, new DTMInfoRowChangeEvent(((DTMInfoRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.DTMInfoRowDeleted != null)) {
                    this.DTMInfoRowDeleted(this, new DTMInfoRowChangeEvent(((DTMInfoRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event. Deleting a DTM cascades to its device types and manifest rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.DTMInfoRowDeleting != null)) {
                    this.DTMInfoRowDeleting(this, new DTMInfoRowChangeEvent(((DTMInfoRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the DTM at once. Its DeviceType and UiManifest rows follow through the
            /// delete cascades, and the device types' own child rows follow them.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveDTMInfoRow(DTMInfoRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class DTMInfoRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached for the column accessors.
            /// </summary>
            private DTMInfoDataTable dTMInfoTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal DTMInfoRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.dTMInfoTable = ((DTMInfoDataTable)(this.Table));
            }

            /// <summary>
            /// Always set for a stored row, because it is the auto-numbered key. DBNull on a
            /// detached row throws StrongTypingException.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int DTMInfoID {
                get {
                    try {
                        return ((int)(this[this.dTMInfoTable.DTMInfoIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DTMInfoID\' in table \'DTMInfo\' is DBNull.", e);
                    }
                }
                set {
                    // Changing the id of a stored row cascades to DeviceType.DTMInfoID and
                    // UiManifest.DtmID.
                    this[this.dTMInfoTable.DTMInfoIDColumn] = value;
                }
            }

            /// <summary>
            /// Optional strings such as Name read DBNull as null rather than throwing.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Name {
                get {
                    if (this.IsNameNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMInfoTable.NameColumn]));
                }
                set {
                    this[this.dTMInfoTable.NameColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Version {
                get {
                    if (this.IsVersionNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMInfoTable.VersionColumn]));
                }
                set {
                    this[this.dTMInfoTable.VersionColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Date {
                get {
                    if (this.IsDateNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMInfoTable.DateColumn]));
                }
                set {
                    this[this.dTMInfoTable.DateColumn] = value;
                }
            }

            /// <summary>
            /// Returns the vendor name string. DTMVendorRow returns the matching parent row
            /// instead.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Vendor {
                get {
                    if (this.IsVendorNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMInfoTable.VendorColumn]));
                }
                set {
                    // A new value must be DBNull or an existing DTMVendor name, or the foreign key
                    // check throws.
                    this[this.dTMInfoTable.VendorColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string ProgID {
                get {
                    if (this.IsProgIDNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMInfoTable.ProgIDColumn]));
                }
                set {
                    this[this.dTMInfoTable.ProgIDColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string FDTXML {
                get {
                    if (this.IsFDTXMLNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMInfoTable.FDTXMLColumn]));
                }
                set {
                    this[this.dTMInfoTable.FDTXMLColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string DtmInfoBuilderRef {
                get {
                    if (this.IsDtmInfoBuilderRefNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMInfoTable.DtmInfoBuilderRefColumn]));
                }
                set {
                    this[this.dTMInfoTable.DtmInfoBuilderRefColumn] = value;
                }
            }

            /// <summary>
            /// Throws StrongTypingException when the row has no FDT version link. Check
            /// IsFdtVersionIDNull first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int FdtVersionID {
                get {
                    try {
                        return ((int)(this[this.dTMInfoTable.FdtVersionIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FdtVersionID\' in table \'DTMInfo\' is DBNull.", e);
                    }
                }
                set {
                    // A new value must name an existing FdtVersion row.
                    this[this.dTMInfoTable.FdtVersionIDColumn] = value;
                }
            }

            /// <summary>
            /// The string DtmID of the DTM. It is not the key used by UiManifest rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string DtmID {
                get {
                    if (this.IsDtmIDNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMInfoTable.DtmIDColumn]));
                }
                set {
                    this[this.dTMInfoTable.DtmIDColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string DtmInitData {
                get {
                    if (this.IsDtmInitDataNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMInfoTable.DtmInitDataColumn]));
                }
                set {
                    this[this.dTMInfoTable.DtmInitDataColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string DtmRootPath {
                get {
                    if (this.IsDtmRootPathNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMInfoTable.DtmRootPathColumn]));
                }
                set {
                    this[this.dTMInfoTable.DtmRootPathColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string FDTXmlType {
                get {
                    if (this.IsFDTXmlTypeNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMInfoTable.FDTXmlTypeColumn]));
                }
                set {
                    this[this.dTMInfoTable.FDTXmlTypeColumn] = value;
                }
            }

            /// <summary>
            /// Optional free-form string. It is not filled by AddDTMInfoRow.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string CustomAttributes {
                get {
                    if (this.IsCustomAttributesNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMInfoTable.CustomAttributesColumn]));
                }
                set {
                    this[this.dTMInfoTable.CustomAttributesColumn] = value;
                }
            }

            /// <summary>
            /// Parent vendor found through DTMVendor_DTMInfo, or null when Vendor is DBNull.
            /// Setting it copies the vendor's Name into Vendor.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMVendorRow DTMVendorRow {
                get { return ((DTMVendorRow)(this.GetParentRow(this.Table.ParentRelations["DTMVendor_DTMInfo"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["DTMVendor_DTMInfo"]); }
            }

            /// <summary>
            /// Parent version row, or null when FdtVersionID is DBNull. Setting it copies the
            /// version's id into FdtVersionID.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public FdtVersionRow FdtVersionRow {
                get { return ((FdtVersionRow)(this.GetParentRow(this.Table.ParentRelations["FdtVersion_DTMInfo"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["FdtVersion_DTMInfo"]); }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsNameNull() {
                return this.IsNull(this.dTMInfoTable.NameColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetNameNull() {
                this[this.dTMInfoTable.NameColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsVersionNull() {
                return this.IsNull(this.dTMInfoTable.VersionColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetVersionNull() {
                this[this.dTMInfoTable.VersionColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDateNull() {
                return this.IsNull(this.dTMInfoTable.DateColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDateNull() {
                this[this.dTMInfoTable.DateColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// True when the DTM has no vendor link.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsVendorNull() {
                return this.IsNull(this.dTMInfoTable.VendorColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetVendorNull() {
                // Detaches the DTM from its vendor. A DBNull child key is not checked by the
                // constraint.
                this[this.dTMInfoTable.VendorColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsProgIDNull() {
                return this.IsNull(this.dTMInfoTable.ProgIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetProgIDNull() {
                this[this.dTMInfoTable.ProgIDColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsFDTXMLNull() {
                return this.IsNull(this.dTMInfoTable.FDTXMLColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetFDTXMLNull() {
                this[this.dTMInfoTable.FDTXMLColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDtmInfoBuilderRefNull() {
                return this.IsNull(this.dTMInfoTable.DtmInfoBuilderRefColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDtmInfoBuilderRefNull() {
                this[this.dTMInfoTable.DtmInfoBuilderRefColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// True when the DTM has no FDT version link. This is the check to make before reading
            /// FdtVersionID.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsFdtVersionIDNull() {
                return this.IsNull(this.dTMInfoTable.FdtVersionIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetFdtVersionIDNull() {
                // Detaches the DTM from its FDT version row.
                this[this.dTMInfoTable.FdtVersionIDColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDtmIDNull() {
                return this.IsNull(this.dTMInfoTable.DtmIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDtmIDNull() {
                this[this.dTMInfoTable.DtmIDColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDtmInitDataNull() {
                return this.IsNull(this.dTMInfoTable.DtmInitDataColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDtmInitDataNull() {
                this[this.dTMInfoTable.DtmInitDataColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDtmRootPathNull() {
                return this.IsNull(this.dTMInfoTable.DtmRootPathColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDtmRootPathNull() {
                this[this.dTMInfoTable.DtmRootPathColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsFDTXmlTypeNull() {
                return this.IsNull(this.dTMInfoTable.FDTXmlTypeColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetFDTXmlTypeNull() {
                this[this.dTMInfoTable.FDTXmlTypeColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsCustomAttributesNull() {
                return this.IsNull(this.dTMInfoTable.CustomAttributesColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetCustomAttributesNull() {
                this[this.dTMInfoTable.CustomAttributesColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// Device types belonging to this DTM, or an empty array when the relation is absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow[] GetDeviceTypeRows() {
                if ((this.Table.ChildRelations["DTMInfo_DeviceType"] == null)) {
                    return new DeviceTypeRow[0];
                }
                return ((DeviceTypeRow[])(base.GetChildRows(this.Table.ChildRelations["DTMInfo_DeviceType"])));
            }

            /// <summary>
            /// UiManifest rows whose DtmID equals this row's DTMInfoID, or an empty array.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public UiManifestRow[] GetUiManifestRows() {
                if ((this.Table.ChildRelations["DTMInfo_UiManifest"] == null)) {
                    return new UiManifestRow[0];
                }
                return ((UiManifestRow[])(base.GetChildRows(this.Table.ChildRelations["DTMInfo_UiManifest"])));
            }
        }

        /// <summary>
        /// Event data pairing a DTMInfoRow with its action.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class DTMInfoRowChangeEvent : global::System.EventArgs {
            private DTMInfoRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public DTMInfoRowChangeEvent(DTMInfoRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public DTMInfoRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class DeviceTypeDataTable : global::System.Data.TypedTableBase<DeviceTypeRow> {
            /// <summary>
            /// Auto-numbered key that six child tables refer to through their DeviceTypeID columns.
            /// </summary>
            private global::System.Data.DataColumn deviceTypeIDColumn;
            private global::System.Data.DataColumn nameColumn;
            private global::System.Data.DataColumn versionColumn;
            private global::System.Data.DataColumn dateColumn;
            /// <summary>
            /// Vendor holds a DeviceVendor name, checked by DeviceVendor_DeviceType when not
            /// DBNull.
            /// </summary>
            private global::System.Data.DataColumn vendorColumn;
            /// <summary>
            /// Links to DTMType.Type by value.
            /// </summary>
            private global::System.Data.DataColumn dTMTypeColumn;
            /// <summary>
            /// A Guid ID for the device type. It is separate from the integer key and is not
            /// constrained to be unique.
            /// </summary>
            private global::System.Data.DataColumn iDColumn;
            private global::System.Data.DataColumn iDVersionColumn;
            private global::System.Data.DataColumn fDTXMLColumn;
            /// <summary>
            /// DeviceIcon is a string. Nothing in this schema resolves it.
            /// </summary>
            private global::System.Data.DataColumn deviceIconColumn;
            /// <summary>
            /// Guid link to DataSetFormat.FormatID.
            /// </summary>
            private global::System.Data.DataColumn formatIDColumn;
            /// <summary>
            /// Integer link to the owning DTMInfo row.
            /// </summary>
            private global::System.Data.DataColumn dTMInfoIDColumn;
            private global::System.Data.DataColumn staticFunctionInfoColumn;
            private global::System.Data.DataColumn subDeviceTypeColumn;
            private global::System.Data.DataColumn customAttributesColumn;

            /// <summary>
            /// Creates the "DeviceType" table with its fifteen columns.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeDataTable() {
                this.TableName = "DeviceType";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Rebinds all fifteen column fields after the base restores the table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected DeviceTypeDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DeviceTypeIDColumn {
                get { return this.deviceTypeIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn NameColumn {
                get { return this.nameColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn VersionColumn {
                get { return this.versionColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DateColumn {
                get { return this.dateColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn VendorColumn {
                get { return this.vendorColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DTMTypeColumn {
                get { return this.dTMTypeColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn IDColumn {
                get { return this.iDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn IDVersionColumn {
                get { return this.iDVersionColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn FDTXMLColumn {
                get { return this.fDTXMLColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DeviceIconColumn {
                get { return this.deviceIconColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn FormatIDColumn {
                get { return this.formatIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DTMInfoIDColumn {
                get { return this.dTMInfoIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn StaticFunctionInfoColumn {
                get { return this.staticFunctionInfoColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn SubDeviceTypeColumn {
                get { return this.subDeviceTypeColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn CustomAttributesColumn {
                get { return this.customAttributesColumn; }
            }

            /// <summary>
            /// Includes rows marked Deleted until changes are accepted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow this[int index] {
                get { return ((DeviceTypeRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed events raised after the base ones.
            /// </summary>
            public event DeviceTypeRowChangeEventHandler DeviceTypeRowChanging;

            public event DeviceTypeRowChangeEventHandler DeviceTypeRowChanged;

            public event DeviceTypeRowChangeEventHandler DeviceTypeRowDeleting;

            public event DeviceTypeRowChangeEventHandler DeviceTypeRowDeleted;

            /// <summary>
            /// Adds a row from NewDeviceTypeRow. Each non-DBNull link value must match its parent
            /// table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddDeviceTypeRow(DeviceTypeRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Builds a device type from values and four optional parent rows. Each non-null parent
            /// supplies its key into the matching link column. A null parent leaves that link
            /// DBNull and unchecked. CustomAttributes is not a parameter.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow AddDeviceTypeRow(string Name, string Version, string Date, DeviceVendorRow parentDeviceVendorRowByDeviceVendor_DeviceType, DTMTypeRow parentDTMTypeRowByDTMType_DeviceType, System.Guid ID, string IDVersion, string FDTXML, string DeviceIcon, DataSetFormatRow parentDataSetFormatRowByDataSetFormat_DeviceType, DTMInfoRow parentDTMInfoRowByDTMInfo_DeviceType, string StaticFunctionInfo, string SubDeviceType) {
                DeviceTypeRow rowDeviceTypeRow = ((DeviceTypeRow)(this.NewRow()));
                // Column order: 0 DeviceTypeID (auto-assigned), 4 Vendor, 5 DTMType, 10 FormatID
                // and 11 DTMInfoID wait for parent rows, and 14 CustomAttributes stays null. The
                // other slots take the arguments in order.
                object[] columnValuesArray = new object[] { null, Name, Version, Date, null, null, ID, IDVersion, FDTXML, DeviceIcon, null, null, StaticFunctionInfo, SubDeviceType, null };
                // Copies the device vendor's Name into slot 4 (Vendor).
                if ((parentDeviceVendorRowByDeviceVendor_DeviceType != null)) {
                    columnValuesArray[4] = parentDeviceVendorRowByDeviceVendor_DeviceType[0];
                }
                // Copies the DTMType row's Type into slot 5.
                if ((parentDTMTypeRowByDTMType_DeviceType != null)) {
                    columnValuesArray[5] = parentDTMTypeRowByDTMType_DeviceType[0];
                }
                // Copies the format's FormatID Guid into slot 10.
                if ((parentDataSetFormatRowByDataSetFormat_DeviceType != null)) {
                    columnValuesArray[10] = parentDataSetFormatRowByDataSetFormat_DeviceType[0];
                }
                // Copies the DTM's DTMInfoID into slot 11. Example: a DTMInfo row with id 3 makes
                // this device type a child of DTM 3.
                if ((parentDTMInfoRowByDTMInfo_DeviceType != null)) {
                    columnValuesArray[11] = parentDTMInfoRowByDTMInfo_DeviceType[0];
                }
                // All four foreign keys are checked when the row is added, not when the array is
                // assigned.
                rowDeviceTypeRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowDeviceTypeRow);
                return rowDeviceTypeRow;
            }

            /// <summary>
            /// Lookup by the generated DeviceTypeID. Returns null when absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow FindByDeviceTypeID(int DeviceTypeID) {
                return ((DeviceTypeRow)(this.Rows.Find(new object[] { DeviceTypeID })));
            }

            /// <summary>
            /// Rebinds the fifteen column fields on the copy.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                DeviceTypeDataTable cln = ((DeviceTypeDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Makes the base Clone and Copy create a DeviceTypeDataTable.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new DeviceTypeDataTable();
            }

            /// <summary>
            /// Binds each field to the column of the same name, or to null when the column is
            /// missing.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.deviceTypeIDColumn = base.Columns["DeviceTypeID"];
                this.nameColumn = base.Columns["Name"];
                this.versionColumn = base.Columns["Version"];
                this.dateColumn = base.Columns["Date"];
                this.vendorColumn = base.Columns["Vendor"];
                this.dTMTypeColumn = base.Columns["DTMType"];
                this.iDColumn = base.Columns["ID"];
                this.iDVersionColumn = base.Columns["IDVersion"];
                this.fDTXMLColumn = base.Columns["FDTXML"];
                this.deviceIconColumn = base.Columns["DeviceIcon"];
                this.formatIDColumn = base.Columns["FormatID"];
                this.dTMInfoIDColumn = base.Columns["DTMInfoID"];
                this.staticFunctionInfoColumn = base.Columns["StaticFunctionInfo"];
                this.subDeviceTypeColumn = base.Columns["SubDeviceType"];
                this.customAttributesColumn = base.Columns["CustomAttributes"];
            }

            /// <summary>
            /// Adds the fifteen columns in the order AddDeviceTypeRow's array relies on, then makes
            /// DeviceTypeID an auto-numbered key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.deviceTypeIDColumn = new global::System.Data.DataColumn("DeviceTypeID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.deviceTypeIDColumn);
                this.nameColumn = new global::System.Data.DataColumn("Name", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.nameColumn);
                this.versionColumn = new global::System.Data.DataColumn("Version", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.versionColumn);
                this.dateColumn = new global::System.Data.DataColumn("Date", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.dateColumn);
                this.vendorColumn = new global::System.Data.DataColumn("Vendor", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.vendorColumn);
                this.dTMTypeColumn = new global::System.Data.DataColumn("DTMType", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.dTMTypeColumn);
                this.iDColumn = new global::System.Data.DataColumn("ID", typeof(System.Guid), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.iDColumn);
                this.iDVersionColumn = new global::System.Data.DataColumn("IDVersion", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.iDVersionColumn);
                this.fDTXMLColumn = new global::System.Data.DataColumn("FDTXML", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.fDTXMLColumn);
                this.deviceIconColumn = new global::System.Data.DataColumn("DeviceIcon", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.deviceIconColumn);
                this.formatIDColumn = new global::System.Data.DataColumn("FormatID", typeof(System.Guid), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.formatIDColumn);
                this.dTMInfoIDColumn = new global::System.Data.DataColumn("DTMInfoID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.dTMInfoIDColumn);
                this.staticFunctionInfoColumn = new global::System.Data.DataColumn("StaticFunctionInfo", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.staticFunctionInfoColumn);
                this.subDeviceTypeColumn = new global::System.Data.DataColumn("SubDeviceType", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.subDeviceTypeColumn);
                this.customAttributesColumn = new global::System.Data.DataColumn("CustomAttributes", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.customAttributesColumn);
                // DeviceTypeID is the primary key behind FindByDeviceTypeID.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] { this.deviceTypeIDColumn }, true));
                this.deviceTypeIDColumn.AllowDBNull = false;
                this.deviceTypeIDColumn.Unique = true;
                // Auto-numbered from 1 in steps of 1.
                this.deviceTypeIDColumn.AutoIncrement = true;
                this.deviceTypeIDColumn.AutoIncrementSeed = 1;
            }

            /// <summary>
            /// Detached typed row with an auto-assigned DeviceTypeID.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow NewDeviceTypeRow() {
                return ((DeviceTypeRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return DeviceTypeRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new DeviceTypeRow(builder);
            }

            /// <summary>
            /// Row arrays are DeviceTypeRow[], which the four parent row classes rely on when they
            /// cast GetChildRows results.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(DeviceTypeRow);
            }

            /// <summary>
            /// Typed changed event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.DeviceTypeRowChanged != null)) {
                    this.DeviceTypeRowChanged(this, new DeviceTypeRowChangeEvent(((DeviceTypeRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed changing event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.DeviceTypeRowChanging != null)) {
                    this.DeviceTypeRowChanging(this, new DeviceTypeRowChangeEvent(((DeviceTypeRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.DeviceTypeRowDeleted != null)) {
                    this.DeviceTypeRowDeleted(this, new DeviceTypeRowChangeEvent(((DeviceTypeRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event. Deleting a device type cascades to its six kinds of child
            /// rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.DeviceTypeRowDeleting != null)) {
                    this.DeviceTypeRowDeleting(this, new DeviceTypeRowChangeEvent(((DeviceTypeRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the device type at once, together with its classification, identification,
            /// language, protocol and format rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveDeviceTypeRow(DeviceTypeRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class DeviceTypeRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached for the accessors.
            /// </summary>
            private DeviceTypeDataTable deviceTypeTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal DeviceTypeRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.deviceTypeTable = ((DeviceTypeDataTable)(this.Table));
            }

            /// <summary>
            /// Always set for stored rows. A DBNull value throws StrongTypingException.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int DeviceTypeID {
                get {
                    try {
                        return ((int)(this[this.deviceTypeTable.DeviceTypeIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DeviceTypeID\' in table \'DeviceType\' is DBNull.", e);
                    }
                }
                set {
                    // A new id cascades to the DeviceTypeID of every child row.
                    this[this.deviceTypeTable.DeviceTypeIDColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Name {
                get {
                    if (this.IsNameNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceTypeTable.NameColumn]));
                }
                set {
                    this[this.deviceTypeTable.NameColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Version {
                get {
                    if (this.IsVersionNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceTypeTable.VersionColumn]));
                }
                set {
                    this[this.deviceTypeTable.VersionColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Date {
                get {
                    if (this.IsDateNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceTypeTable.DateColumn]));
                }
                set {
                    this[this.deviceTypeTable.DateColumn] = value;
                }
            }

            /// <summary>
            /// Vendor name string. DeviceVendorRow gives the parent row itself.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Vendor {
                get {
                    if (this.IsVendorNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceTypeTable.VendorColumn]));
                }
                set {
                    this[this.deviceTypeTable.VendorColumn] = value;
                }
            }

            /// <summary>
            /// DTM type string. DTMTypeRow gives the parent row itself.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string DTMType {
                get {
                    if (this.IsDTMTypeNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceTypeTable.DTMTypeColumn]));
                }
                set {
                    this[this.deviceTypeTable.DTMTypeColumn] = value;
                }
            }

            /// <summary>
            /// Throws StrongTypingException when ID is DBNull. Check IsIDNull first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public System.Guid ID {
                get {
                    try {
                        return ((System.Guid)(this[this.deviceTypeTable.IDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ID\' in table \'DeviceType\' is DBNull.", e);
                    }
                }
                set {
                    this[this.deviceTypeTable.IDColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string IDVersion {
                get {
                    if (this.IsIDVersionNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceTypeTable.IDVersionColumn]));
                }
                set {
                    this[this.deviceTypeTable.IDVersionColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string FDTXML {
                get {
                    if (this.IsFDTXMLNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceTypeTable.FDTXMLColumn]));
                }
                set {
                    this[this.deviceTypeTable.FDTXMLColumn] = value;
                }
            }

            /// <summary>
            /// The icon string stored with the device type.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string DeviceIcon {
                get {
                    if (this.IsDeviceIconNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceTypeTable.DeviceIconColumn]));
                }
                set {
                    this[this.deviceTypeTable.DeviceIconColumn] = value;
                }
            }

            /// <summary>
            /// Throws when the device type has no format link. Check IsFormatIDNull first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public System.Guid FormatID {
                get {
                    try {
                        return ((System.Guid)(this[this.deviceTypeTable.FormatIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FormatID\' in table \'DeviceType\' is DBNull.", e);
                    }
                }
                set {
                    this[this.deviceTypeTable.FormatIDColumn] = value;
                }
            }

            /// <summary>
            /// Throws when the device type has no DTM link. Check IsDTMInfoIDNull first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int DTMInfoID {
                get {
                    try {
                        return ((int)(this[this.deviceTypeTable.DTMInfoIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DTMInfoID\' in table \'DeviceType\' is DBNull.", e);
                    }
                }
                set {
                    this[this.deviceTypeTable.DTMInfoIDColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string StaticFunctionInfo {
                get {
                    if (this.IsStaticFunctionInfoNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceTypeTable.StaticFunctionInfoColumn]));
                }
                set {
                    this[this.deviceTypeTable.StaticFunctionInfoColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string SubDeviceType {
                get {
                    if (this.IsSubDeviceTypeNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceTypeTable.SubDeviceTypeColumn]));
                }
                set {
                    this[this.deviceTypeTable.SubDeviceTypeColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string CustomAttributes {
                get {
                    if (this.IsCustomAttributesNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceTypeTable.CustomAttributesColumn]));
                }
                set {
                    this[this.deviceTypeTable.CustomAttributesColumn] = value;
                }
            }

            /// <summary>
            /// Parent device vendor, or null when Vendor is DBNull. Setting it copies the vendor's
            /// Name into Vendor.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceVendorRow DeviceVendorRow {
                get { return ((DeviceVendorRow)(this.GetParentRow(this.Table.ParentRelations["DeviceVendor_DeviceType"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["DeviceVendor_DeviceType"]); }
            }

            /// <summary>
            /// Parent DTMType row, or null when DTMType is DBNull. Setting it copies its Type.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMTypeRow DTMTypeRow {
                get { return ((DTMTypeRow)(this.GetParentRow(this.Table.ParentRelations["DTMType_DeviceType"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["DTMType_DeviceType"]); }
            }

            /// <summary>
            /// Parent format row, or null when FormatID is DBNull. Setting it copies its FormatID.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DataSetFormatRow DataSetFormatRow {
                get { return ((DataSetFormatRow)(this.GetParentRow(this.Table.ParentRelations["DataSetFormat_DeviceType"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["DataSetFormat_DeviceType"]); }
            }

            /// <summary>
            /// Owning DTM row, or null when DTMInfoID is DBNull. Setting it copies the DTM's
            /// DTMInfoID.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMInfoRow DTMInfoRow {
                get { return ((DTMInfoRow)(this.GetParentRow(this.Table.ParentRelations["DTMInfo_DeviceType"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["DTMInfo_DeviceType"]); }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsNameNull() {
                return this.IsNull(this.deviceTypeTable.NameColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetNameNull() {
                this[this.deviceTypeTable.NameColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsVersionNull() {
                return this.IsNull(this.deviceTypeTable.VersionColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetVersionNull() {
                this[this.deviceTypeTable.VersionColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDateNull() {
                return this.IsNull(this.deviceTypeTable.DateColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDateNull() {
                this[this.deviceTypeTable.DateColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsVendorNull() {
                return this.IsNull(this.deviceTypeTable.VendorColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetVendorNull() {
                this[this.deviceTypeTable.VendorColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDTMTypeNull() {
                return this.IsNull(this.deviceTypeTable.DTMTypeColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDTMTypeNull() {
                this[this.deviceTypeTable.DTMTypeColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// True when the Guid ID is unset. This is the guard before reading ID.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsIDNull() {
                return this.IsNull(this.deviceTypeTable.IDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetIDNull() {
                this[this.deviceTypeTable.IDColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsIDVersionNull() {
                return this.IsNull(this.deviceTypeTable.IDVersionColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetIDVersionNull() {
                this[this.deviceTypeTable.IDVersionColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsFDTXMLNull() {
                return this.IsNull(this.deviceTypeTable.FDTXMLColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetFDTXMLNull() {
                this[this.deviceTypeTable.FDTXMLColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDeviceIconNull() {
                return this.IsNull(this.deviceTypeTable.DeviceIconColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDeviceIconNull() {
                this[this.deviceTypeTable.DeviceIconColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// True when the device type has no format link.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsFormatIDNull() {
                return this.IsNull(this.deviceTypeTable.FormatIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetFormatIDNull() {
                this[this.deviceTypeTable.FormatIDColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// True when the device type belongs to no DTM row.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDTMInfoIDNull() {
                return this.IsNull(this.deviceTypeTable.DTMInfoIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDTMInfoIDNull() {
                this[this.deviceTypeTable.DTMInfoIDColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsStaticFunctionInfoNull() {
                return this.IsNull(this.deviceTypeTable.StaticFunctionInfoColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetStaticFunctionInfoNull() {
                this[this.deviceTypeTable.StaticFunctionInfoColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsSubDeviceTypeNull() {
                return this.IsNull(this.deviceTypeTable.SubDeviceTypeColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetSubDeviceTypeNull() {
                this[this.deviceTypeTable.SubDeviceTypeColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsCustomAttributesNull() {
                return this.IsNull(this.deviceTypeTable.CustomAttributesColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetCustomAttributesNull() {
                this[this.deviceTypeTable.CustomAttributesColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// Classification rows of this device type, or an empty array when the relation is
            /// absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceClassificationRow[] GetDeviceClassificationRows() {
                if ((this.Table.ChildRelations["DeviceType_DeviceClassification"] == null)) {
                    return new DeviceClassificationRow[0];
                }
                return ((DeviceClassificationRow[])(base.GetChildRows(this.Table.ChildRelations["DeviceType_DeviceClassification"])));
            }

            /// <summary>
            /// Identification rows of this device type, via DeviceType_DeviceIdentification.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceIdentificationRow[] GetDeviceIdentificationRows() {
                if ((this.Table.ChildRelations["DeviceType_DeviceIdentification"] == null)) {
                    return new DeviceIdentificationRow[0];
                }
                return ((DeviceIdentificationRow[])(base.GetChildRows(this.Table.ChildRelations["DeviceType_DeviceIdentification"])));
            }

            /// <summary>
            /// Language rows of this device type. They may repeat an LCID, since that table has no
            /// key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public LanguagesRow[] GetLanguagesRows() {
                if ((this.Table.ChildRelations["DeviceType_Languages"] == null)) {
                    return new LanguagesRow[0];
                }
                return ((LanguagesRow[])(base.GetChildRows(this.Table.ChildRelations["DeviceType_Languages"])));
            }

            /// <summary>
            /// Protocols this device type requires, as link rows. Each link row's ProtocolRow gives
            /// the protocol.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public RequiredProtocolsRow[] GetRequiredProtocolsRows() {
                if ((this.Table.ChildRelations["DeviceType_RequiredProtocols"] == null)) {
                    return new RequiredProtocolsRow[0];
                }
                return ((RequiredProtocolsRow[])(base.GetChildRows(this.Table.ChildRelations["DeviceType_RequiredProtocols"])));
            }

            /// <summary>
            /// Supported-protocol link rows of this device type.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedProtocolsRow[] GetSupportedProtocolsRows() {
                if ((this.Table.ChildRelations["DeviceType_SupportedProtocols"] == null)) {
                    return new SupportedProtocolsRow[0];
                }
                return ((SupportedProtocolsRow[])(base.GetChildRows(this.Table.ChildRelations["DeviceType_SupportedProtocols"])));
            }

            /// <summary>
            /// Supported-format link rows of this device type, each with its SupportLevel.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedDataSetFormatsRow[] GetSupportedDataSetFormatsRows() {
                if ((this.Table.ChildRelations["DeviceType_SupportedDataSetFormats"] == null)) {
                    return new SupportedDataSetFormatsRow[0];
                }
                return ((SupportedDataSetFormatsRow[])(base.GetChildRows(this.Table.ChildRelations["DeviceType_SupportedDataSetFormats"])));
            }
        }

        /// <summary>
        /// Event data pairing a DeviceTypeRow with its action.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class DeviceTypeRowChangeEvent : global::System.EventArgs {
            private DeviceTypeRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public DeviceTypeRowChangeEvent(DeviceTypeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public DeviceTypeRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class DeviceClassificationDataTable : global::System.Data.TypedTableBase<DeviceClassificationRow> {
            /// <summary>
            /// Auto-numbered key of a classification row. Nothing else refers to it.
            /// </summary>
            private global::System.Data.DataColumn classificationIDColumn;
            /// <summary>
            /// Classification and Domain are free strings.
            /// </summary>
            private global::System.Data.DataColumn classificationColumn;
            private global::System.Data.DataColumn domainColumn;
            /// <summary>
            /// Link to the owning device type, checked by DeviceType_DeviceClassification.
            /// </summary>
            private global::System.Data.DataColumn deviceTypeIDColumn;

            /// <summary>
            /// Creates the "DeviceClassification" table with its four columns.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceClassificationDataTable() {
                this.TableName = "DeviceClassification";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Rebinds the four column fields after the base restores the table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected DeviceClassificationDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn ClassificationIDColumn {
                get { return this.classificationIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn ClassificationColumn {
                get { return this.classificationColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DomainColumn {
                get { return this.domainColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DeviceTypeIDColumn {
                get { return this.deviceTypeIDColumn; }
            }

            /// <summary>
            /// Includes rows marked Deleted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceClassificationRow this[int index] {
                get { return ((DeviceClassificationRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed events raised after the base ones.
            /// </summary>
            public event DeviceClassificationRowChangeEventHandler DeviceClassificationRowChanging;

            public event DeviceClassificationRowChangeEventHandler DeviceClassificationRowChanged;

            public event DeviceClassificationRowChangeEventHandler DeviceClassificationRowDeleting;

            public event DeviceClassificationRowChangeEventHandler DeviceClassificationRowDeleted;

            /// <summary>
            /// Adds a row from NewDeviceClassificationRow. A non-DBNull DeviceTypeID must name an
            /// existing device type.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddDeviceClassificationRow(DeviceClassificationRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Adds one classification for the given device type. A null parent leaves the row
            /// unattached, with DeviceTypeID DBNull.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceClassificationRow AddDeviceClassificationRow(string Classification, string Domain, DeviceTypeRow parentDeviceTypeRowByDeviceType_DeviceClassification) {
                DeviceClassificationRow rowDeviceClassificationRow = ((DeviceClassificationRow)(this.NewRow()));
                // Slot 0 null draws ClassificationID from auto-increment. Slot 3 receives the
                // parent's DeviceTypeID when a parent is given.
                object[] columnValuesArray = new object[] { null, Classification, Domain, null };
                if ((parentDeviceTypeRowByDeviceType_DeviceClassification != null)) {
                    columnValuesArray[3] = parentDeviceTypeRowByDeviceType_DeviceClassification[0];
                }
                rowDeviceClassificationRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowDeviceClassificationRow);
                return rowDeviceClassificationRow;
            }

            /// <summary>
            /// Lookup by ClassificationID. Returns null when absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceClassificationRow FindByClassificationID(int ClassificationID) {
                return ((DeviceClassificationRow)(this.Rows.Find(new object[] { ClassificationID })));
            }

            /// <summary>
            /// Rebinds the four fields on the copy.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                DeviceClassificationDataTable cln = ((DeviceClassificationDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Makes base Clone and Copy create this typed table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new DeviceClassificationDataTable();
            }

            /// <summary>
            /// Binds the column fields by name, leaving null for missing columns.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.classificationIDColumn = base.Columns["ClassificationID"];
                this.classificationColumn = base.Columns["Classification"];
                this.domainColumn = base.Columns["Domain"];
                this.deviceTypeIDColumn = base.Columns["DeviceTypeID"];
            }

            /// <summary>
            /// Four columns, with ClassificationID as the auto-numbered key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.classificationIDColumn = new global::System.Data.DataColumn("ClassificationID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.classificationIDColumn);
                this.classificationColumn = new global::System.Data.DataColumn("Classification", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.classificationColumn);
                this.domainColumn = new global::System.Data.DataColumn("Domain", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.domainColumn);
                this.deviceTypeIDColumn = new global::System.Data.DataColumn("DeviceTypeID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.deviceTypeIDColumn);
                // Primary key behind FindByClassificationID.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] { this.classificationIDColumn }, true));
                this.classificationIDColumn.AllowDBNull = false;
                this.classificationIDColumn.Unique = true;
                // Auto-numbered from 1 in steps of 1.
                this.classificationIDColumn.AutoIncrement = true;
                this.classificationIDColumn.AutoIncrementSeed = 1;
            }

            /// <summary>
            /// Detached typed row.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceClassificationRow NewDeviceClassificationRow() {
                return ((DeviceClassificationRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return DeviceClassificationRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new DeviceClassificationRow(builder);
            }

            /// <summary>
            /// Row arrays are DeviceClassificationRow[], as
            /// DeviceTypeRow.GetDeviceClassificationRows needs.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(DeviceClassificationRow);
            }

            /// <summary>
            /// Typed changed event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.DeviceClassificationRowChanged != null)) {
                    this.DeviceClassificationRowChanged(this, new DeviceClassificationRowChangeEvent(((DeviceClassificationRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed changing event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.DeviceClassificationRowChanging != null)) {
                    this.DeviceClassificationRowChanging(this, new DeviceClassificationRowChangeEvent(((DeviceClassificationRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.DeviceClassificationRowDeleted != null)) {
                    this.DeviceClassificationRowDeleted(this, new DeviceClassificationRowChangeEvent(((DeviceClassificationRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.DeviceClassificationRowDeleting != null)) {
                    this.DeviceClassificationRowDeleting(this, new DeviceClassificationRowChangeEvent(((DeviceClassificationRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the row at once. No other table depends on it.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveDeviceClassificationRow(DeviceClassificationRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class DeviceClassificationRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached at construction.
            /// </summary>
            private DeviceClassificationDataTable deviceClassificationTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal DeviceClassificationRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.deviceClassificationTable = ((DeviceClassificationDataTable)(this.Table));
            }

            /// <summary>
            /// Auto-assigned key. It throws only if read while DBNull.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int ClassificationID {
                get {
                    try {
                        return ((int)(this[this.deviceClassificationTable.ClassificationIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ClassificationID\' in table \'DeviceClassification\' is DBNull.", e);
                    }
                }
                set {
                    this[this.deviceClassificationTable.ClassificationIDColumn] = value;
                }
            }

            /// <summary>
            /// Optional. DBNull reads as null.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Classification {
                get {
                    if (this.IsClassificationNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceClassificationTable.ClassificationColumn]));
                }
                set {
                    this[this.deviceClassificationTable.ClassificationColumn] = value;
                }
            }

            /// <summary>
            /// Optional. DBNull reads as null.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string Domain {
                get {
                    if (this.IsDomainNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceClassificationTable.DomainColumn]));
                }
                set {
                    this[this.deviceClassificationTable.DomainColumn] = value;
                }
            }

            /// <summary>
            /// Throws StrongTypingException when the row has no device type. Check
            /// IsDeviceTypeIDNull first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int DeviceTypeID {
                get {
                    try {
                        return ((int)(this[this.deviceClassificationTable.DeviceTypeIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DeviceTypeID\' in table \'DeviceClassification\' is DBNull.", e);
                    }
                }
                set {
                    this[this.deviceClassificationTable.DeviceTypeIDColumn] = value;
                }
            }

            /// <summary>
            /// Owning device type, or null when unattached. Setting it copies the parent's
            /// DeviceTypeID.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow DeviceTypeRow {
                get { return ((DeviceTypeRow)(this.GetParentRow(this.Table.ParentRelations["DeviceType_DeviceClassification"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["DeviceType_DeviceClassification"]); }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsClassificationNull() {
                return this.IsNull(this.deviceClassificationTable.ClassificationColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetClassificationNull() {
                this[this.deviceClassificationTable.ClassificationColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDomainNull() {
                return this.IsNull(this.deviceClassificationTable.DomainColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDomainNull() {
                this[this.deviceClassificationTable.DomainColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// True when the row is not attached to a device type.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDeviceTypeIDNull() {
                return this.IsNull(this.deviceClassificationTable.DeviceTypeIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDeviceTypeIDNull() {
                this[this.deviceClassificationTable.DeviceTypeIDColumn] = global::System.Convert.DBNull;
            }
        }

        /// <summary>
        /// Event data pairing a DeviceClassificationRow with its action.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class DeviceClassificationRowChangeEvent : global::System.EventArgs {
            private DeviceClassificationRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public DeviceClassificationRowChangeEvent(DeviceClassificationRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public DeviceClassificationRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class DeviceIdentificationDataTable : global::System.Data.TypedTableBase<DeviceIdentificationRow> {
            /// <summary>
            /// Auto-numbered key of an identification row.
            /// </summary>
            private global::System.Data.DataColumn deviceIdentificationIDColumn;
            /// <summary>
            /// FDTXML and FDTXmlType are free strings.
            /// </summary>
            private global::System.Data.DataColumn fDTXMLColumn;
            private global::System.Data.DataColumn fDTXmlTypeColumn;
            /// <summary>
            /// Link to the owning device type.
            /// </summary>
            private global::System.Data.DataColumn deviceTypeIDColumn;
            /// <summary>
            /// A Guid that no relation checks, unlike the ProtocolID columns of the link tables.
            /// </summary>
            private global::System.Data.DataColumn protocolIDColumn;
            private global::System.Data.DataColumn subDeviceTypeColumn;

            /// <summary>
            /// Creates the "DeviceIdentification" table with its six columns.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceIdentificationDataTable() {
                this.TableName = "DeviceIdentification";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Rebinds the six column fields after the base restores the table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected DeviceIdentificationDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DeviceIdentificationIDColumn {
                get { return this.deviceIdentificationIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn FDTXMLColumn {
                get { return this.fDTXMLColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn FDTXmlTypeColumn {
                get { return this.fDTXmlTypeColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DeviceTypeIDColumn {
                get { return this.deviceTypeIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn ProtocolIDColumn {
                get { return this.protocolIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn SubDeviceTypeColumn {
                get { return this.subDeviceTypeColumn; }
            }

            /// <summary>
            /// Includes rows marked Deleted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceIdentificationRow this[int index] {
                get { return ((DeviceIdentificationRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed events raised after the base ones.
            /// </summary>
            public event DeviceIdentificationRowChangeEventHandler DeviceIdentificationRowChanging;

            public event DeviceIdentificationRowChangeEventHandler DeviceIdentificationRowChanged;

            public event DeviceIdentificationRowChangeEventHandler DeviceIdentificationRowDeleting;

            public event DeviceIdentificationRowChangeEventHandler DeviceIdentificationRowDeleted;

            /// <summary>
            /// Adds a row from NewDeviceIdentificationRow. Only DeviceTypeID is checked against a
            /// parent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddDeviceIdentificationRow(DeviceIdentificationRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Adds one identification for a device type. ProtocolID is stored as given, with no
            /// lookup in Protocol.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceIdentificationRow AddDeviceIdentificationRow(string FDTXML, string FDTXmlType, DeviceTypeRow parentDeviceTypeRowByDeviceType_DeviceIdentification, System.Guid ProtocolID, string SubDeviceType) {
                DeviceIdentificationRow rowDeviceIdentificationRow = ((DeviceIdentificationRow)(this.NewRow()));
                // Column order: 0 ID (auto), 1 FDTXML, 2 FDTXmlType, 3 DeviceTypeID (from the
                // parent), 4 ProtocolID, 5 SubDeviceType.
                object[] columnValuesArray = new object[] { null, FDTXML, FDTXmlType, null, ProtocolID, SubDeviceType };
                if ((parentDeviceTypeRowByDeviceType_DeviceIdentification != null)) {
                    columnValuesArray[3] = parentDeviceTypeRowByDeviceType_DeviceIdentification[0];
                }
                rowDeviceIdentificationRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowDeviceIdentificationRow);
                return rowDeviceIdentificationRow;
            }

            /// <summary>
            /// Lookup by the generated id. Returns null when absent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceIdentificationRow FindByDeviceIdentificationID(int DeviceIdentificationID) {
                return ((DeviceIdentificationRow)(this.Rows.Find(new object[] { DeviceIdentificationID })));
            }

            /// <summary>
            /// Rebinds the six fields on the copy.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                DeviceIdentificationDataTable cln = ((DeviceIdentificationDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Makes base Clone and Copy create this typed table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new DeviceIdentificationDataTable();
            }

            /// <summary>
            /// Binds the column fields by name, leaving null for missing columns.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.deviceIdentificationIDColumn = base.Columns["DeviceIdentificationID"];
                this.fDTXMLColumn = base.Columns["FDTXML"];
                this.fDTXmlTypeColumn = base.Columns["FDTXmlType"];
                this.deviceTypeIDColumn = base.Columns["DeviceTypeID"];
                this.protocolIDColumn = base.Columns["ProtocolID"];
                this.subDeviceTypeColumn = base.Columns["SubDeviceType"];
            }

            /// <summary>
            /// Six columns, with DeviceIdentificationID as the auto-numbered key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.deviceIdentificationIDColumn = new global::System.Data.DataColumn("DeviceIdentificationID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.deviceIdentificationIDColumn);
                this.fDTXMLColumn = new global::System.Data.DataColumn("FDTXML", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.fDTXMLColumn);
                this.fDTXmlTypeColumn = new global::System.Data.DataColumn("FDTXmlType", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.fDTXmlTypeColumn);
                this.deviceTypeIDColumn = new global::System.Data.DataColumn("DeviceTypeID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.deviceTypeIDColumn);
                this.protocolIDColumn = new global::System.Data.DataColumn("ProtocolID", typeof(System.Guid), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.protocolIDColumn);
                this.subDeviceTypeColumn = new global::System.Data.DataColumn("SubDeviceType", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.subDeviceTypeColumn);
                // Primary key behind FindByDeviceIdentificationID.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] { this.deviceIdentificationIDColumn }, true));
                this.deviceIdentificationIDColumn.AllowDBNull = false;
                this.deviceIdentificationIDColumn.Unique = true;
                this.deviceIdentificationIDColumn.AutoIncrement = true;
                this.deviceIdentificationIDColumn.AutoIncrementSeed = 1;
            }

            /// <summary>
            /// Detached typed row.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceIdentificationRow NewDeviceIdentificationRow() {
                return ((DeviceIdentificationRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return DeviceIdentificationRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new DeviceIdentificationRow(builder);
            }

            /// <summary>
            /// Row arrays are DeviceIdentificationRow[].
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(DeviceIdentificationRow);
            }

            /// <summary>
            /// Typed changed event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.DeviceIdentificationRowChanged != null)) {
                    this.DeviceIdentificationRowChanged(this, new DeviceIdentificationRowChangeEvent(((DeviceIdentificationRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed changing event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.DeviceIdentificationRowChanging != null)) {
                    this.DeviceIdentificationRowChanging(this, new DeviceIdentificationRowChangeEvent(((DeviceIdentificationRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.DeviceIdentificationRowDeleted != null)) {
                    this.DeviceIdentificationRowDeleted(this, new DeviceIdentificationRowChangeEvent(((DeviceIdentificationRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.DeviceIdentificationRowDeleting != null)) {
                    this.DeviceIdentificationRowDeleting(this, new DeviceIdentificationRowChangeEvent(((DeviceIdentificationRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the row at once.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveDeviceIdentificationRow(DeviceIdentificationRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class DeviceIdentificationRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached at construction.
            /// </summary>
            private DeviceIdentificationDataTable deviceIdentificationTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal DeviceIdentificationRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.deviceIdentificationTable = ((DeviceIdentificationDataTable)(this.Table));
            }

            /// <summary>
            /// Auto-assigned key. It throws only when read as DBNull.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int DeviceIdentificationID {
                get {
                    try {
                        return ((int)(this[this.deviceIdentificationTable.DeviceIdentificationIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DeviceIdentificationID\' in table \'DeviceIdentification\' is DBNull.", e);
                    }
                }
                set {
                    this[this.deviceIdentificationTable.DeviceIdentificationIDColumn] = value;
                }
            }

            /// <summary>
            /// Optional. DBNull reads as null.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string FDTXML {
                get {
                    if (this.IsFDTXMLNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceIdentificationTable.FDTXMLColumn]));
                }
                set {
                    this[this.deviceIdentificationTable.FDTXMLColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string FDTXmlType {
                get {
                    if (this.IsFDTXmlTypeNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceIdentificationTable.FDTXmlTypeColumn]));
                }
                set {
                    this[this.deviceIdentificationTable.FDTXmlTypeColumn] = value;
                }
            }

            /// <summary>
            /// Throws when the row is not attached. Check IsDeviceTypeIDNull first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int DeviceTypeID {
                get {
                    try {
                        return ((int)(this[this.deviceIdentificationTable.DeviceTypeIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DeviceTypeID\' in table \'DeviceIdentification\' is DBNull.", e);
                    }
                }
                set {
                    this[this.deviceIdentificationTable.DeviceTypeIDColumn] = value;
                }
            }

            /// <summary>
            /// Throws StrongTypingException when ProtocolID is DBNull. Check IsProtocolIDNull
            /// first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public System.Guid ProtocolID {
                get {
                    try {
                        return ((System.Guid)(this[this.deviceIdentificationTable.ProtocolIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ProtocolID\' in table \'DeviceIdentification\' is DBNull.", e);
                    }
                }
                set {
                    this[this.deviceIdentificationTable.ProtocolIDColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string SubDeviceType {
                get {
                    if (this.IsSubDeviceTypeNull()) {
                        return null;
                    }
                    return ((string)(this[this.deviceIdentificationTable.SubDeviceTypeColumn]));
                }
                set {
                    this[this.deviceIdentificationTable.SubDeviceTypeColumn] = value;
                }
            }

            /// <summary>
            /// Owning device type, or null. Setting it copies the parent's DeviceTypeID.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow DeviceTypeRow {
                get { return ((DeviceTypeRow)(this.GetParentRow(this.Table.ParentRelations["DeviceType_DeviceIdentification"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["DeviceType_DeviceIdentification"]); }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsFDTXMLNull() {
                return this.IsNull(this.deviceIdentificationTable.FDTXMLColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetFDTXMLNull() {
                this[this.deviceIdentificationTable.FDTXMLColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsFDTXmlTypeNull() {
                return this.IsNull(this.deviceIdentificationTable.FDTXmlTypeColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetFDTXmlTypeNull() {
                this[this.deviceIdentificationTable.FDTXmlTypeColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDeviceTypeIDNull() {
                return this.IsNull(this.deviceIdentificationTable.DeviceTypeIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDeviceTypeIDNull() {
                this[this.deviceIdentificationTable.DeviceTypeIDColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// True when no protocol Guid is stored.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsProtocolIDNull() {
                return this.IsNull(this.deviceIdentificationTable.ProtocolIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetProtocolIDNull() {
                this[this.deviceIdentificationTable.ProtocolIDColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsSubDeviceTypeNull() {
                return this.IsNull(this.deviceIdentificationTable.SubDeviceTypeColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetSubDeviceTypeNull() {
                this[this.deviceIdentificationTable.SubDeviceTypeColumn] = global::System.Convert.DBNull;
            }
        }

        /// <summary>
        /// Event data pairing a DeviceIdentificationRow with its action.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class DeviceIdentificationRowChangeEvent : global::System.EventArgs {
            private DeviceIdentificationRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public DeviceIdentificationRowChangeEvent(DeviceIdentificationRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public DeviceIdentificationRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class LanguagesDataTable : global::System.Data.TypedTableBase<LanguagesRow> {
            /// <summary>
            /// LCID held as a string. The table has no key, so duplicates are allowed.
            /// </summary>
            private global::System.Data.DataColumn lCIDColumn;
            /// <summary>
            /// Link to the owning device type, checked by DeviceType_Languages.
            /// </summary>
            private global::System.Data.DataColumn deviceTypeIDColumn;

            /// <summary>
            /// Creates the "Languages" table with its two columns and no key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public LanguagesDataTable() {
                this.TableName = "Languages";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Rebinds both column fields after the base restores the table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected LanguagesDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn LCIDColumn {
                get { return this.lCIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DeviceTypeIDColumn {
                get { return this.deviceTypeIDColumn; }
            }

            /// <summary>
            /// Includes rows marked Deleted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public LanguagesRow this[int index] {
                get { return ((LanguagesRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed events raised after the base ones.
            /// </summary>
            public event LanguagesRowChangeEventHandler LanguagesRowChanging;

            public event LanguagesRowChangeEventHandler LanguagesRowChanged;

            public event LanguagesRowChangeEventHandler LanguagesRowDeleting;

            public event LanguagesRowChangeEventHandler LanguagesRowDeleted;

            /// <summary>
            /// Adds a row from NewLanguagesRow. Only the device type link is checked.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddLanguagesRow(LanguagesRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Adds one LCID for a device type. Calling it twice with the same values adds two
            /// rows.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public LanguagesRow AddLanguagesRow(string LCID, DeviceTypeRow parentDeviceTypeRowByDeviceType_Languages) {
                LanguagesRow rowLanguagesRow = ((LanguagesRow)(this.NewRow()));
                // LCID goes in slot 0. Slot 1 receives the parent's DeviceTypeID when a parent is
                // given.
                object[] columnValuesArray = new object[] { LCID, null };
                if ((parentDeviceTypeRowByDeviceType_Languages != null)) {
                    columnValuesArray[1] = parentDeviceTypeRowByDeviceType_Languages[0];
                }
                rowLanguagesRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowLanguagesRow);
                return rowLanguagesRow;
            }

            /// <summary>
            /// Rebinds both fields on the copy. There is no FindBy method, because the table has no
            /// key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                LanguagesDataTable cln = ((LanguagesDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Makes base Clone and Copy create a LanguagesDataTable.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new LanguagesDataTable();
            }

            /// <summary>
            /// Binds both column fields by name.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.lCIDColumn = base.Columns["LCID"];
                this.deviceTypeIDColumn = base.Columns["DeviceTypeID"];
            }

            /// <summary>
            /// Two columns and no constraints of their own. Rows.Find cannot be used on this table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.lCIDColumn = new global::System.Data.DataColumn("LCID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.lCIDColumn);
                this.deviceTypeIDColumn = new global::System.Data.DataColumn("DeviceTypeID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.deviceTypeIDColumn);
            }

            /// <summary>
            /// Detached typed row.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public LanguagesRow NewLanguagesRow() {
                return ((LanguagesRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return LanguagesRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new LanguagesRow(builder);
            }

            /// <summary>
            /// Row arrays are LanguagesRow[].
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(LanguagesRow);
            }

            /// <summary>
            /// Typed changed event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.LanguagesRowChanged != null)) {
                    this.LanguagesRowChanged(this, new LanguagesRowChangeEvent(((LanguagesRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed changing event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.LanguagesRowChanging != null)) {
                    this.LanguagesRowChanging(this, new LanguagesRowChangeEvent(((LanguagesRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.LanguagesRowDeleted != null)) {
                    this.LanguagesRowDeleted(this, new LanguagesRowChangeEvent(((LanguagesRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.LanguagesRowDeleting != null)) {
                    this.LanguagesRowDeleting(this, new LanguagesRowChangeEvent(((LanguagesRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the row at once.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveLanguagesRow(LanguagesRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class LanguagesRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached at construction.
            /// </summary>
            private LanguagesDataTable languagesTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal LanguagesRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.languagesTable = ((LanguagesDataTable)(this.Table));
            }

            /// <summary>
            /// Optional. DBNull reads as null.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string LCID {
                get {
                    if (this.IsLCIDNull()) {
                        return null;
                    }
                    return ((string)(this[this.languagesTable.LCIDColumn]));
                }
                set {
                    this[this.languagesTable.LCIDColumn] = value;
                }
            }

            /// <summary>
            /// Throws when the row is unattached. Check IsDeviceTypeIDNull first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int DeviceTypeID {
                get {
                    try {
                        return ((int)(this[this.languagesTable.DeviceTypeIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DeviceTypeID\' in table \'Languages\' is DBNull.", e);
                    }
                }
                set {
                    this[this.languagesTable.DeviceTypeIDColumn] = value;
                }
            }

            /// <summary>
            /// Owning device type, or null. Setting it copies the parent's DeviceTypeID.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow DeviceTypeRow {
                get { return ((DeviceTypeRow)(this.GetParentRow(this.Table.ParentRelations["DeviceType_Languages"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["DeviceType_Languages"]); }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsLCIDNull() {
                return this.IsNull(this.languagesTable.LCIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetLCIDNull() {
                this[this.languagesTable.LCIDColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDeviceTypeIDNull() {
                return this.IsNull(this.languagesTable.DeviceTypeIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDeviceTypeIDNull() {
                this[this.languagesTable.DeviceTypeIDColumn] = global::System.Convert.DBNull;
            }
        }

        /// <summary>
        /// Event data pairing a LanguagesRow with its action.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class LanguagesRowChangeEvent : global::System.EventArgs {
            private LanguagesRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public LanguagesRowChangeEvent(LanguagesRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public LanguagesRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class RequiredProtocolsDataTable : global::System.Data.TypedTableBase<RequiredProtocolsRow> {
            /// <summary>
            /// Protocol side of the link, checked by Protocol_RequiredProtocols.
            /// </summary>
            private global::System.Data.DataColumn protocolIDColumn;
            /// <summary>
            /// Device type side of the link, checked by DeviceType_RequiredProtocols.
            /// </summary>
            private global::System.Data.DataColumn deviceTypeIDColumn;

            /// <summary>
            /// Creates the "RequiredProtocols" table with its two link columns and no key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public RequiredProtocolsDataTable() {
                this.TableName = "RequiredProtocols";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Rebinds both column fields after the base restores the table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected RequiredProtocolsDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn ProtocolIDColumn {
                get { return this.protocolIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DeviceTypeIDColumn {
                get { return this.deviceTypeIDColumn; }
            }

            /// <summary>
            /// Includes rows marked Deleted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public RequiredProtocolsRow this[int index] {
                get { return ((RequiredProtocolsRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed events raised after the base ones.
            /// </summary>
            public event RequiredProtocolsRowChangeEventHandler RequiredProtocolsRowChanging;

            public event RequiredProtocolsRowChangeEventHandler RequiredProtocolsRowChanged;

            public event RequiredProtocolsRowChangeEventHandler RequiredProtocolsRowDeleting;

            public event RequiredProtocolsRowChangeEventHandler RequiredProtocolsRowDeleted;

            /// <summary>
            /// Adds a row from NewRequiredProtocolsRow. Each non-DBNull link must match its parent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddRequiredProtocolsRow(RequiredProtocolsRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Links a protocol to a device type. Nothing stops the same pair from being added
            /// twice, since the table has no key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public RequiredProtocolsRow AddRequiredProtocolsRow(ProtocolRow parentProtocolRowByProtocol_RequiredProtocols, DeviceTypeRow parentDeviceTypeRowByDeviceType_RequiredProtocols) {
                RequiredProtocolsRow rowRequiredProtocolsRow = ((RequiredProtocolsRow)(this.NewRow()));
                // Both slots start null and are filled only from the parent rows given.
                object[] columnValuesArray = new object[] { null, null };
                // Copies the protocol's ProtocolID into slot 0.
                if ((parentProtocolRowByProtocol_RequiredProtocols != null)) {
                    columnValuesArray[0] = parentProtocolRowByProtocol_RequiredProtocols[0];
                }
                // Copies the device type's DeviceTypeID into slot 1.
                if ((parentDeviceTypeRowByDeviceType_RequiredProtocols != null)) {
                    columnValuesArray[1] = parentDeviceTypeRowByDeviceType_RequiredProtocols[0];
                }
                rowRequiredProtocolsRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowRequiredProtocolsRow);
                return rowRequiredProtocolsRow;
            }

            /// <summary>
            /// Rebinds both fields on the copy.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                RequiredProtocolsDataTable cln = ((RequiredProtocolsDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Makes base Clone and Copy create this typed table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new RequiredProtocolsDataTable();
            }

            /// <summary>
            /// Binds both column fields by name.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.protocolIDColumn = base.Columns["ProtocolID"];
                this.deviceTypeIDColumn = base.Columns["DeviceTypeID"];
            }

            /// <summary>
            /// Two link columns with no key. Duplicate pairs are allowed.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.protocolIDColumn = new global::System.Data.DataColumn("ProtocolID", typeof(System.Guid), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.protocolIDColumn);
                this.deviceTypeIDColumn = new global::System.Data.DataColumn("DeviceTypeID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.deviceTypeIDColumn);
            }

            /// <summary>
            /// Detached typed row.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public RequiredProtocolsRow NewRequiredProtocolsRow() {
                return ((RequiredProtocolsRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return RequiredProtocolsRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new RequiredProtocolsRow(builder);
            }

            /// <summary>
            /// Row arrays are RequiredProtocolsRow[], which both parent row classes rely on when
            /// they cast.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(RequiredProtocolsRow);
            }

            /// <summary>
            /// Typed changed event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.RequiredProtocolsRowChanged != null)) {
                    this.RequiredProtocolsRowChanged(this, new RequiredProtocolsRowChangeEvent(((RequiredProtocolsRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed changing event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.RequiredProtocolsRowChanging != null)) {
                    this.RequiredProtocolsRowChanging(this, new RequiredProtocolsRowChangeEvent(((RequiredProtocolsRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.RequiredProtocolsRowDeleted != null)) {
                    this.RequiredProtocolsRowDeleted(this, new RequiredProtocolsRowChangeEvent(((RequiredProtocolsRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.RequiredProtocolsRowDeleting != null)) {
                    this.RequiredProtocolsRowDeleting(this, new RequiredProtocolsRowChangeEvent(((RequiredProtocolsRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the link row at once. Neither parent is affected.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveRequiredProtocolsRow(RequiredProtocolsRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class RequiredProtocolsRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached at construction.
            /// </summary>
            private RequiredProtocolsDataTable requiredProtocolsTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal RequiredProtocolsRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.requiredProtocolsTable = ((RequiredProtocolsDataTable)(this.Table));
            }

            /// <summary>
            /// Throws StrongTypingException when the protocol link is DBNull. Check
            /// IsProtocolIDNull first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public System.Guid ProtocolID {
                get {
                    try {
                        return ((System.Guid)(this[this.requiredProtocolsTable.ProtocolIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ProtocolID\' in table \'RequiredProtocols\' is DBNull.", e);
                    }
                }
                set {
                    this[this.requiredProtocolsTable.ProtocolIDColumn] = value;
                }
            }

            /// <summary>
            /// Throws when the device type link is DBNull. Check IsDeviceTypeIDNull first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int DeviceTypeID {
                get {
                    try {
                        return ((int)(this[this.requiredProtocolsTable.DeviceTypeIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DeviceTypeID\' in table \'RequiredProtocols\' is DBNull.", e);
                    }
                }
                set {
                    this[this.requiredProtocolsTable.DeviceTypeIDColumn] = value;
                }
            }

            /// <summary>
            /// The device type that requires the protocol, or null when unlinked.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow DeviceTypeRow {
                get { return ((DeviceTypeRow)(this.GetParentRow(this.Table.ParentRelations["DeviceType_RequiredProtocols"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["DeviceType_RequiredProtocols"]); }
            }

            /// <summary>
            /// The required protocol row, or null when ProtocolID is DBNull. Setting it copies the
            /// protocol's id.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public ProtocolRow ProtocolRow {
                get { return ((ProtocolRow)(this.GetParentRow(this.Table.ParentRelations["Protocol_RequiredProtocols"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["Protocol_RequiredProtocols"]); }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsProtocolIDNull() {
                return this.IsNull(this.requiredProtocolsTable.ProtocolIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetProtocolIDNull() {
                this[this.requiredProtocolsTable.ProtocolIDColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDeviceTypeIDNull() {
                return this.IsNull(this.requiredProtocolsTable.DeviceTypeIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDeviceTypeIDNull() {
                this[this.requiredProtocolsTable.DeviceTypeIDColumn] = global::System.Convert.DBNull;
            }
        }

        /// <summary>
        /// Event data pairing a RequiredProtocolsRow with its action.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class RequiredProtocolsRowChangeEvent : global::System.EventArgs {
            private RequiredProtocolsRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public RequiredProtocolsRowChangeEvent(RequiredProtocolsRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public RequiredProtocolsRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class SupportedProtocolsDataTable : global::System.Data.TypedTableBase<SupportedProtocolsRow> {
            /// <summary>
            /// Protocol side of the link, checked by Protocol_SupportedProtocols.
            /// </summary>
            private global::System.Data.DataColumn protocolIDColumn;
            /// <summary>
            /// Device type side of the link, checked by DeviceType_SupportedProtocols.
            /// </summary>
            private global::System.Data.DataColumn deviceTypeIDColumn;

            /// <summary>
            /// Creates the "SupportedProtocols" table with two link columns and no key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedProtocolsDataTable() {
                this.TableName = "SupportedProtocols";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Rebinds both column fields after the base restores the table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected SupportedProtocolsDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn ProtocolIDColumn {
                get { return this.protocolIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DeviceTypeIDColumn {
                get { return this.deviceTypeIDColumn; }
            }

            /// <summary>
            /// Includes rows marked Deleted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedProtocolsRow this[int index] {
                get { return ((SupportedProtocolsRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed events raised after the base ones.
            /// </summary>
            public event SupportedProtocolsRowChangeEventHandler SupportedProtocolsRowChanging;

            public event SupportedProtocolsRowChangeEventHandler SupportedProtocolsRowChanged;

            public event SupportedProtocolsRowChangeEventHandler SupportedProtocolsRowDeleting;

            public event SupportedProtocolsRowChangeEventHandler SupportedProtocolsRowDeleted;

            /// <summary>
            /// Adds a row from NewSupportedProtocolsRow. Each non-DBNull link must match its
            /// parent.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddSupportedProtocolsRow(SupportedProtocolsRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Links a protocol to a device type as supported. The table has no key, so a repeated
            /// pair adds a second row.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedProtocolsRow AddSupportedProtocolsRow(ProtocolRow parentProtocolRowByProtocol_SupportedProtocols, DeviceTypeRow parentDeviceTypeRowByDeviceType_SupportedProtocols) {
                SupportedProtocolsRow rowSupportedProtocolsRow = ((SupportedProtocolsRow)(this.NewRow()));
                // Slot 0 takes the protocol's ProtocolID and slot 1 the device type's
                // DeviceTypeID, each only when its parent is given.
                object[] columnValuesArray = new object[] { null, null };
                if ((parentProtocolRowByProtocol_SupportedProtocols != null)) {
                    columnValuesArray[0] = parentProtocolRowByProtocol_SupportedProtocols[0];
                }
                if ((parentDeviceTypeRowByDeviceType_SupportedProtocols != null)) {
                    columnValuesArray[1] = parentDeviceTypeRowByDeviceType_SupportedProtocols[0];
                }
                rowSupportedProtocolsRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowSupportedProtocolsRow);
                return rowSupportedProtocolsRow;
            }

            /// <summary>
            /// Rebinds both fields on the copy.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                SupportedProtocolsDataTable cln = ((SupportedProtocolsDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Makes base Clone and Copy create this typed table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new SupportedProtocolsDataTable();
            }

            /// <summary>
            /// Binds both column fields by name.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.protocolIDColumn = base.Columns["ProtocolID"];
                this.deviceTypeIDColumn = base.Columns["DeviceTypeID"];
            }

            /// <summary>
            /// Two link columns: a Guid ProtocolID and an integer DeviceTypeID.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.protocolIDColumn = new global::System.Data.DataColumn("ProtocolID", typeof(System.Guid), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.protocolIDColumn);
                this.deviceTypeIDColumn = new global::System.Data.DataColumn("DeviceTypeID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.deviceTypeIDColumn);
            }

            /// <summary>
            /// Detached typed row.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedProtocolsRow NewSupportedProtocolsRow() {
                return ((SupportedProtocolsRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return SupportedProtocolsRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new SupportedProtocolsRow(builder);
            }

            /// <summary>
            /// Row arrays are SupportedProtocolsRow[], which the parent row classes rely on when
            /// they cast.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(SupportedProtocolsRow);
            }

            /// <summary>
            /// Typed changed event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.SupportedProtocolsRowChanged != null)) {
                    this.SupportedProtocolsRowChanged(this, new SupportedProtocolsRowChangeEvent(((SupportedProtocolsRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed changing event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.SupportedProtocolsRowChanging != null)) {
                    this.SupportedProtocolsRowChanging(this, new SupportedProtocolsRowChangeEvent(((SupportedProtocolsRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.SupportedProtocolsRowDeleted != null)) {
                    this.SupportedProtocolsRowDeleted(this, new SupportedProtocolsRowChangeEvent(((SupportedProtocolsRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.SupportedProtocolsRowDeleting != null)) {
                    this.SupportedProtocolsRowDeleting(this, new SupportedProtocolsRowChangeEvent(((SupportedProtocolsRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the link row at once.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveSupportedProtocolsRow(SupportedProtocolsRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class SupportedProtocolsRow : global::System.Data.DataRow {
            private SupportedProtocolsDataTable protocolsTable;

            /// <summary>
            /// Created through the table's NewRowFromBuilder, which is why rows of this table can
            /// be cast to this class.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal SupportedProtocolsRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.protocolsTable = ((SupportedProtocolsDataTable)(this.Table));
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class SupportedDataSetFormatsDataTable : global::System.Data.TypedTableBase<SupportedDataSetFormatsRow> {
            /// <summary>
            /// Free string describing how far the device type supports the format.
            /// </summary>
            private global::System.Data.DataColumn supportLevelColumn;
            /// <summary>
            /// Device type side, checked by DeviceType_SupportedDataSetFormats.
            /// </summary>
            private global::System.Data.DataColumn deviceTypeIDColumn;
            /// <summary>
            /// Format side, checked by DataSetFormat_SupportedDataSetFormats.
            /// </summary>
            private global::System.Data.DataColumn formatIDColumn;

            /// <summary>
            /// Creates the "SupportedDataSetFormats" table with its three columns and no key.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedDataSetFormatsDataTable() {
                this.TableName = "SupportedDataSetFormats";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Rebinds the three column fields after the base restores the table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected SupportedDataSetFormatsDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn SupportLevelColumn {
                get { return this.supportLevelColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn DeviceTypeIDColumn {
                get { return this.deviceTypeIDColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn FormatIDColumn {
                get { return this.formatIDColumn; }
            }

            /// <summary>
            /// Includes rows marked Deleted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedDataSetFormatsRow this[int index] {
                get { return ((SupportedDataSetFormatsRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed events raised after the base ones.
            /// </summary>
            public event SupportedDataSetFormatsRowChangeEventHandler SupportedDataSetFormatsRowChanging;

            public event SupportedDataSetFormatsRowChangeEventHandler SupportedDataSetFormatsRowChanged;

            public event SupportedDataSetFormatsRowChangeEventHandler SupportedDataSetFormatsRowDeleting;

            public event SupportedDataSetFormatsRowChangeEventHandler SupportedDataSetFormatsRowDeleted;

            /// <summary>
            /// Adds a row from NewSupportedDataSetFormatsRow. Both links are checked when they are
            /// not DBNull.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddSupportedDataSetFormatsRow(SupportedDataSetFormatsRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Records that a device type supports a format at the given level. A null parent
            /// leaves that link DBNull.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedDataSetFormatsRow AddSupportedDataSetFormatsRow(string SupportLevel, DeviceTypeRow parentDeviceTypeRowByDeviceType_SupportedDataSetFormats, DataSetFormatRow parentDataSetFormatRowByDataSetFormat_SupportedDataSetFormats) {
                SupportedDataSetFormatsRow rowSupportedDataSetFormatsRow = ((SupportedDataSetFormatsRow)(this.NewRow()));
                // SupportLevel goes in slot 0. Slot 1 receives DeviceTypeID and slot 2 FormatID
                // from the parents.
                object[] columnValuesArray = new object[] { SupportLevel, null, null };
                if ((parentDeviceTypeRowByDeviceType_SupportedDataSetFormats != null)) {
                    columnValuesArray[1] = parentDeviceTypeRowByDeviceType_SupportedDataSetFormats[0];
                }
                if ((parentDataSetFormatRowByDataSetFormat_SupportedDataSetFormats != null)) {
                    columnValuesArray[2] = parentDataSetFormatRowByDataSetFormat_SupportedDataSetFormats[0];
                }
                rowSupportedDataSetFormatsRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowSupportedDataSetFormatsRow);
                return rowSupportedDataSetFormatsRow;
            }

            /// <summary>
            /// Rebinds the three fields on the copy.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                SupportedDataSetFormatsDataTable cln = ((SupportedDataSetFormatsDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Makes base Clone and Copy create this typed table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new SupportedDataSetFormatsDataTable();
            }

            /// <summary>
            /// Binds the three column fields by name.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.supportLevelColumn = base.Columns["SupportLevel"];
                this.deviceTypeIDColumn = base.Columns["DeviceTypeID"];
                this.formatIDColumn = base.Columns["FormatID"];
            }

            /// <summary>
            /// Three columns with no key, so the same device type and format may appear with
            /// several levels.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.supportLevelColumn = new global::System.Data.DataColumn("SupportLevel", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.supportLevelColumn);
                this.deviceTypeIDColumn = new global::System.Data.DataColumn("DeviceTypeID", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.deviceTypeIDColumn);
                this.formatIDColumn = new global::System.Data.DataColumn("FormatID", typeof(System.Guid), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.formatIDColumn);
            }

            /// <summary>
            /// Detached typed row.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedDataSetFormatsRow NewSupportedDataSetFormatsRow() {
                return ((SupportedDataSetFormatsRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return SupportedDataSetFormatsRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new SupportedDataSetFormatsRow(builder);
            }

            /// <summary>
            /// Row arrays are SupportedDataSetFormatsRow[].
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(SupportedDataSetFormatsRow);
            }

            /// <summary>
            /// Typed changed event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.SupportedDataSetFormatsRowChanged != null)) {
                    this.SupportedDataSetFormatsRowChanged(this, new SupportedDataSetFormatsRowChangeEvent(((SupportedDataSetFormatsRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed changing event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.SupportedDataSetFormatsRowChanging != null)) {
                    this.SupportedDataSetFormatsRowChanging(this, new SupportedDataSetFormatsRowChangeEvent(((SupportedDataSetFormatsRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.SupportedDataSetFormatsRowDeleted != null)) {
                    this.SupportedDataSetFormatsRowDeleted(this, new SupportedDataSetFormatsRowChangeEvent(((SupportedDataSetFormatsRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.SupportedDataSetFormatsRowDeleting != null)) {
                    this.SupportedDataSetFormatsRowDeleting(this, new SupportedDataSetFormatsRowChangeEvent(((SupportedDataSetFormatsRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the row at once.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveSupportedDataSetFormatsRow(SupportedDataSetFormatsRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class SupportedDataSetFormatsRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached at construction.
            /// </summary>
            private SupportedDataSetFormatsDataTable supportedDataSetFormatsTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal SupportedDataSetFormatsRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.supportedDataSetFormatsTable = ((SupportedDataSetFormatsDataTable)(this.Table));
            }

            /// <summary>
            /// Optional. DBNull reads as null.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string SupportLevel {
                get {
                    if (this.IsSupportLevelNull()) {
                        return null;
                    }
                    return ((string)(this[this.supportedDataSetFormatsTable.SupportLevelColumn]));
                }
                set {
                    this[this.supportedDataSetFormatsTable.SupportLevelColumn] = value;
                }
            }

            /// <summary>
            /// Throws when unlinked from a device type. Check IsDeviceTypeIDNull first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int DeviceTypeID {
                get {
                    try {
                        return ((int)(this[this.supportedDataSetFormatsTable.DeviceTypeIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DeviceTypeID\' in table \'SupportedDataSetFormats\' is DBNull.", e);
                    }
                }
                set {
                    this[this.supportedDataSetFormatsTable.DeviceTypeIDColumn] = value;
                }
            }

            /// <summary>
            /// Throws when unlinked from a format. Check IsFormatIDNull first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public System.Guid FormatID {
                get {
                    try {
                        return ((System.Guid)(this[this.supportedDataSetFormatsTable.FormatIDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FormatID\' in table \'SupportedDataSetFormats\' is DBNull.", e);
                    }
                }
                set {
                    this[this.supportedDataSetFormatsTable.FormatIDColumn] = value;
                }
            }

            /// <summary>
            /// The device type of this entry, or null when unlinked.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DeviceTypeRow DeviceTypeRow {
                get { return ((DeviceTypeRow)(this.GetParentRow(this.Table.ParentRelations["DeviceType_SupportedDataSetFormats"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["DeviceType_SupportedDataSetFormats"]); }
            }

            /// <summary>
            /// The format of this entry, or null when FormatID is DBNull.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DataSetFormatRow DataSetFormatRow {
                get { return ((DataSetFormatRow)(this.GetParentRow(this.Table.ParentRelations["DataSetFormat_SupportedDataSetFormats"]))); }
                set { this.SetParentRow(value, this.Table.ParentRelations["DataSetFormat_SupportedDataSetFormats"]); }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsSupportLevelNull() {
                return this.IsNull(this.supportedDataSetFormatsTable.SupportLevelColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetSupportLevelNull() {
                this[this.supportedDataSetFormatsTable.SupportLevelColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsDeviceTypeIDNull() {
                return this.IsNull(this.supportedDataSetFormatsTable.DeviceTypeIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetDeviceTypeIDNull() {
                this[this.supportedDataSetFormatsTable.DeviceTypeIDColumn] = global::System.Convert.DBNull;
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsFormatIDNull() {
                return this.IsNull(this.supportedDataSetFormatsTable.FormatIDColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetFormatIDNull() {
                this[this.supportedDataSetFormatsTable.FormatIDColumn] = global::System.Convert.DBNull;
            }
        }

        /// <summary>
        /// Event data pairing a SupportedDataSetFormatsRow with its action.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class SupportedDataSetFormatsRowChangeEvent : global::System.EventArgs {
            private SupportedDataSetFormatsRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public SupportedDataSetFormatsRowChangeEvent(SupportedDataSetFormatsRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public SupportedDataSetFormatsRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        [global::System.Serializable()]
        public partial class DTMModificationFlagDataTable : global::System.Data.TypedTableBase<DTMModificationFlagRow> {
            /// <summary>
            /// A free string with no constraint.
            /// </summary>
            private global::System.Data.DataColumn lastUpdateTagColumn;
            /// <summary>
            /// Integer column. It may be DBNull, and the getter then throws.
            /// </summary>
            private global::System.Data.DataColumn fdtMajorVersionColumn;

            /// <summary>
            /// Creates the "DTMModificationFlag" table, which stands alone with no key, relation or
            /// constraint.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMModificationFlagDataTable() {
                this.TableName = "DTMModificationFlag";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// Rebinds both column fields after the base restores the table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected DTMModificationFlagDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : base(info, context) {
                this.BindColumns();
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn LastUpdateTagColumn {
                get { return this.lastUpdateTagColumn; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn FdtMajorVersionColumn {
                get { return this.fdtMajorVersionColumn; }
            }

            /// <summary>
            /// Includes rows marked Deleted.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int Count {
                get { return this.Rows.Count; }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMModificationFlagRow this[int index] {
                get { return ((DTMModificationFlagRow)(this.Rows[index])); }
            }

            /// <summary>
            /// Typed events raised after the base ones.
            /// </summary>
            public event DTMModificationFlagRowChangeEventHandler DTMModificationFlagRowChanging;

            public event DTMModificationFlagRowChangeEventHandler DTMModificationFlagRowChanged;

            public event DTMModificationFlagRowChangeEventHandler DTMModificationFlagRowDeleting;

            public event DTMModificationFlagRowChangeEventHandler DTMModificationFlagRowDeleted;

            /// <summary>
            /// Adds a row from NewDTMModificationFlagRow. Nothing limits how many rows the table
            /// holds.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AddDTMModificationFlagRow(DTMModificationFlagRow row) {
                this.Rows.Add(row);
            }

            /// <summary>
            /// Adds one row. Calling it again adds another row rather than replacing the first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMModificationFlagRow AddDTMModificationFlagRow(string LastUpdateTag, int FdtMajorVersion) {
                DTMModificationFlagRow rowDTMModificationFlagRow = ((DTMModificationFlagRow)(this.NewRow()));
                // LastUpdateTag goes in slot 0 and FdtMajorVersion in slot 1, boxed from the int
                // argument.
                object[] columnValuesArray = new object[] { LastUpdateTag, FdtMajorVersion };
                rowDTMModificationFlagRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowDTMModificationFlagRow);
                return rowDTMModificationFlagRow;
            }

            /// <summary>
            /// Rebinds both fields on the copy.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                DTMModificationFlagDataTable cln = ((DTMModificationFlagDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }

            /// <summary>
            /// Makes base Clone and Copy create this typed table.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new DTMModificationFlagDataTable();
            }

            /// <summary>
            /// Binds both column fields by name.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void BindColumns() {
                this.lastUpdateTagColumn = base.Columns["LastUpdateTag"];
                this.fdtMajorVersionColumn = base.Columns["FdtMajorVersion"];
            }

            /// <summary>
            /// A string column and an integer column, with no constraints of their own.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.lastUpdateTagColumn = new global::System.Data.DataColumn("LastUpdateTag", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.lastUpdateTagColumn);
                this.fdtMajorVersionColumn = new global::System.Data.DataColumn("FdtMajorVersion", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.fdtMajorVersionColumn);
            }

            /// <summary>
            /// Detached typed row.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMModificationFlagRow NewDTMModificationFlagRow() {
                return ((DTMModificationFlagRow)(this.NewRow()));
            }

            /// <summary>
            /// Makes NewRow return DTMModificationFlagRow objects.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new DTMModificationFlagRow(builder);
            }

            /// <summary>
            /// Row arrays are DTMModificationFlagRow[].
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(DTMModificationFlagRow);
            }

            /// <summary>
            /// Typed changed event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.DTMModificationFlagRowChanged != null)) {
                    this.DTMModificationFlagRowChanged(this, new DTMModificationFlagRowChangeEvent(((DTMModificationFlagRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed changing event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.DTMModificationFlagRowChanging != null)) {
                    this.DTMModificationFlagRowChanging(this, new DTMModificationFlagRowChangeEvent(((DTMModificationFlagRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleted event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.DTMModificationFlagRowDeleted != null)) {
                    this.DTMModificationFlagRowDeleted(this, new DTMModificationFlagRowChangeEvent(((DTMModificationFlagRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Typed deleting event after the base one.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.DTMModificationFlagRowDeleting != null)) {
                    this.DTMModificationFlagRowDeleting(this, new DTMModificationFlagRowChangeEvent(((DTMModificationFlagRow)(e.Row)), e.Action));
                }
            }

            /// <summary>
            /// Removes the row at once. No other table is affected.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemoveDTMModificationFlagRow(DTMModificationFlagRow row) {
                this.Rows.Remove(row);
            }
        }

        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class DTMModificationFlagRow : global::System.Data.DataRow {
            /// <summary>
            /// Typed table cached at construction.
            /// </summary>
            private DTMModificationFlagDataTable dTMModificationFlagTable;

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal DTMModificationFlagRow(global::System.Data.DataRowBuilder rb) : base(rb) {
                this.dTMModificationFlagTable = ((DTMModificationFlagDataTable)(this.Table));
            }

            /// <summary>
            /// Optional. DBNull reads as null.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public string LastUpdateTag {
                get {
                    if (this.IsLastUpdateTagNull()) {
                        return null;
                    }
                    return ((string)(this[this.dTMModificationFlagTable.LastUpdateTagColumn]));
                }
                set {
                    this[this.dTMModificationFlagTable.LastUpdateTagColumn] = value;
                }
            }

            /// <summary>
            /// Throws StrongTypingException when the value is DBNull. Check IsFdtMajorVersionNull
            /// first.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public int FdtMajorVersion {
                get {
                    try {
                        return ((int)(this[this.dTMModificationFlagTable.FdtMajorVersionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FdtMajorVersion\' in table \'DTMModificationFlag\' is DBNull.", e);
                    }
                }
                set {
                    this[this.dTMModificationFlagTable.FdtMajorVersionColumn] = value;
                }
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsLastUpdateTagNull() {
                return this.IsNull(this.dTMModificationFlagTable.LastUpdateTagColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetLastUpdateTagNull() {
                this[this.dTMModificationFlagTable.LastUpdateTagColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// True when no major version is stored. This is the guard before reading
            /// FdtMajorVersion.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsFdtMajorVersionNull() {
                return this.IsNull(this.dTMModificationFlagTable.FdtMajorVersionColumn);
            }

            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetFdtMajorVersionNull() {
                this[this.dTMModificationFlagTable.FdtMajorVersionColumn] = global::System.Convert.DBNull;
            }
        }

        /// <summary>
        /// Event data pairing a DTMModificationFlagRow with its action.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class DTMModificationFlagRowChangeEvent : global::System.EventArgs {
            private DTMModificationFlagRow eventRow;
            private global::System.Data.DataRowAction eventAction;

            public DTMModificationFlagRowChangeEvent(DTMModificationFlagRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }

            public DTMModificationFlagRow Row {
                get { return this.eventRow; }
            }

            public global::System.Data.DataRowAction Action {
                get { return this.eventAction; }
            }
        }
    }
}
