using System;
using System.Data;
using System.Diagnostics;
using System.Xml.Schema;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Runtime.Serialization;
using System.Xml.Serialization;

namespace MelmeNix.Runtime
{
    public partial class DTMCatalogDataset : DataSet
    {
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [XmlSchemaProvider("GetTypedTableSchema")]
        public class UiManifestDataTable : TypedTableBase<UiManifestRow>
        {
            
            private DataColumn uiManifestIdColumn;
            
            private DataColumn fdtXmlColumn;
            
            private DataColumn fdtXmlTypeColumn;
            
            private DataColumn dtmIdColumn;
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public UiManifestDataTable()
            {
                this.TableName = "UiManifest";
                this.BeginInit();
                this.CreateColumns();
                this.EndInit();
            }

            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            internal UiManifestDataTable(DataTable table)
            {
                this.TableName = table.TableName;
                if ((table.CaseSensitive != table.DataSet.CaseSensitive))
                {
                    this.CaseSensitive = table.CaseSensitive;
                }
                if ((table.Locale.ToString() != table.DataSet.Locale.ToString()))
                {
                    this.Locale = table.Locale;
                }
                if ((table.Namespace != table.DataSet.Namespace))
                {
                    this.Namespace = table.Namespace;
                }
                this.Prefix = table.Prefix;
                this.MinimumCapacity = table.MinimumCapacity;
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            protected UiManifestDataTable(SerializationInfo info, StreamingContext context) : 
                    base(info, context)
            {
                this.BindColumns();
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public DataColumn UiManifestIDColumn
            {
                get
                {
                    return this.uiManifestIdColumn;
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public DataColumn FdtXmlColumn
            {
                get
                {
                    return this.fdtXmlColumn;
                }
            }

            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public DataColumn FdtXmlTypeColumn
            {
                get
                {
                    return this.fdtXmlTypeColumn;
                }
            }

            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public DataColumn DtmIDColumn
            {
                get
                {
                    return this.dtmIdColumn;
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            [Browsable(false)]
            public int Count
            {
                get
                {
                    return this.Rows.Count;
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public UiManifestRow this[int index]
            {
                get
                {
                    return ((UiManifestRow)(this.Rows[index]));
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event UiManifestRowChangeEventHandler UiManifestRowChanging;
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event UiManifestRowChangeEventHandler UiManifestRowChanged;
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event UiManifestRowChangeEventHandler UiManifestRowDeleting;
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event UiManifestRowChangeEventHandler UiManifestRowDeleted;

            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public void AddUiManifestRow(UiManifestRow row)
            {
                this.Rows.Add(row);
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public UiManifestRow AddUiManifestRow(string FdtXml, string FdtXmlType, DTMCatalogDataset.DTMInfoRow parentDTMInfoRowByDTMInfo_UiManifest)
            {
                UiManifestRow rowUiManifestRow = ((UiManifestRow)(this.NewRow()));
                object[] columnValuesArray = new object[] {
                        null,
                        FdtXml,
                        FdtXmlType,
                        null};
                if ((parentDTMInfoRowByDTMInfo_UiManifest != null))
                {
                    columnValuesArray[3] = parentDTMInfoRowByDTMInfo_UiManifest[0];
                }
                rowUiManifestRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowUiManifestRow);
                return rowUiManifestRow;
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public UiManifestRow FindByUiManifestID(int UiManifestID)
            {
                return ((UiManifestRow)(this.Rows.Find(new object[] {
                            UiManifestID})));
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public override DataTable Clone()
            {
                UiManifestDataTable cln = ((UiManifestDataTable)(base.Clone()));
                cln.BindColumns();
                return cln;
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            protected override DataTable CreateInstance()
            {
                return new UiManifestDataTable();
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            internal void BindColumns()
            {
                this.uiManifestIdColumn = base.Columns["UiManifestID"];
                this.fdtXmlColumn = base.Columns["FdtXml"];
                this.fdtXmlTypeColumn = base.Columns["FdtXmlType"];
                this.dtmIdColumn = base.Columns["DtmID"];
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            private void CreateColumns()
            {
                this.uiManifestIdColumn = new DataColumn("UiManifestID", typeof(int), null, MappingType.Element);
                base.Columns.Add(this.uiManifestIdColumn);
                this.fdtXmlColumn = new DataColumn("FdtXml", typeof(string), null, MappingType.Element);
                base.Columns.Add(this.fdtXmlColumn);
                this.fdtXmlTypeColumn = new DataColumn("FdtXmlType", typeof(string), null, MappingType.Element);
                base.Columns.Add(this.fdtXmlTypeColumn);
                this.dtmIdColumn = new DataColumn("DtmID", typeof(int), null, MappingType.Element);
                base.Columns.Add(this.dtmIdColumn);
                this.Constraints.Add(new UniqueConstraint("Constraint1", new DataColumn[] {
                                this.uiManifestIdColumn}, true));
                this.uiManifestIdColumn.AutoIncrement = true;
                this.uiManifestIdColumn.AllowDBNull = false;
                this.uiManifestIdColumn.Unique = true;
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public UiManifestRow NewUiManifestRow()
            {
                return ((UiManifestRow)(this.NewRow()));
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
            {
                return new UiManifestRow(builder);
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            protected override System.Type GetRowType()
            {
                return typeof(UiManifestRow);
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                base.OnRowChanged(e);
                if ((this.UiManifestRowChanged != null))
                {
                    this.UiManifestRowChanged(this, new UiManifestRowChangeEvent(((UiManifestRow)(e.Row)), e.Action));
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            protected override void OnRowChanging(DataRowChangeEventArgs e)
            {
                base.OnRowChanging(e);
                if ((this.UiManifestRowChanging != null))
                {
                    this.UiManifestRowChanging(this, new UiManifestRowChangeEvent(((UiManifestRow)(e.Row)), e.Action));
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            protected override void OnRowDeleted(DataRowChangeEventArgs e)
            {
                base.OnRowDeleted(e);
                if ((this.UiManifestRowDeleted != null))
                {
                    this.UiManifestRowDeleted(this, new UiManifestRowChangeEvent(((UiManifestRow)(e.Row)), e.Action));
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            protected override void OnRowDeleting(DataRowChangeEventArgs e)
            {
                base.OnRowDeleting(e);
                if ((this.UiManifestRowDeleting != null))
                {
                    this.UiManifestRowDeleting(this, new UiManifestRowChangeEvent(((UiManifestRow)(e.Row)), e.Action));
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public void RemoveUiManifestRow(UiManifestRow row)
            {
                this.Rows.Remove(row);
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public static XmlSchemaComplexType GetTypedTableSchema(XmlSchemaSet xs)
            {
                XmlSchemaComplexType type = new XmlSchemaComplexType();
                XmlSchemaSequence sequence = new XmlSchemaSequence();
                DTMCatalogDataset ds = new DTMCatalogDataset();
                XmlSchemaAny any1 = new XmlSchemaAny();
                any1.Namespace = "http://www.w3.org/2001/XMLSchema";
                any1.MinOccurs = new decimal(0);
                any1.MaxOccurs = decimal.MaxValue;
                any1.ProcessContents = XmlSchemaContentProcessing.Lax;
                sequence.Items.Add(any1);
                XmlSchemaAny any2 = new XmlSchemaAny();
                any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1";
                any2.MinOccurs = new decimal(1);
                any2.ProcessContents = XmlSchemaContentProcessing.Lax;
                sequence.Items.Add(any2);
                XmlSchemaAttribute attribute1 = new XmlSchemaAttribute();
                attribute1.Name = "namespace";
                attribute1.FixedValue = ds.Namespace;
                type.Attributes.Add(attribute1);
                XmlSchemaAttribute attribute2 = new XmlSchemaAttribute();
                attribute2.Name = "tableTypeName";
                attribute2.FixedValue = "UiManifestDataTable";
                type.Attributes.Add(attribute2);
                type.Particle = sequence;
                XmlSchema dsSchema = ds.GetSchemaSerializable();
                if (xs.Contains(dsSchema.TargetNamespace))
                {
                    System.IO.MemoryStream s1 = new System.IO.MemoryStream();
                    System.IO.MemoryStream s2 = new System.IO.MemoryStream();
                    try
                    {
                        dsSchema.Write(s1);
                        System.Collections.IEnumerator schemas = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator();
                        while (schemas.MoveNext())
                        {
                            XmlSchema schema = ((XmlSchema)(schemas.Current));
                            s2.SetLength(0);
                            schema.Write(s2);
                            if ((s1.Length == s2.Length))
                            {
                                s1.Position = 0;
                                s2.Position = 0;
                                for (; ((s1.Position != s1.Length) 
                                            && (s1.ReadByte() == s2.ReadByte())); )
                                {
                                    ;
                                }
                                if ((s1.Position == s1.Length))
                                {
                                    return type;
                                }
                            }
                        }
                    }
                    finally
                    {
                        if ((s1 != null))
                        {
                            s1.Close();
                        }
                        if ((s2 != null))
                        {
                            s2.Close();
                        }
                    }
                }
                xs.Add(dsSchema);
                return type;
            }
        }

        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public class UiManifestRow : DataRow
        {
            
            private UiManifestDataTable uiManifestTable;
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            internal UiManifestRow(DataRowBuilder rb) : 
                    base(rb)
            {
                this.uiManifestTable = ((UiManifestDataTable)(this.Table));
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public int UiManifestID
            {
                get
                {
                    return ((int)(this[this.uiManifestTable.UiManifestIDColumn]));
                }
                set
                {
                    this[this.uiManifestTable.UiManifestIDColumn] = value;
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public string FdtXml
            {
                get
                {
                    try
                    {
                        return ((string)(this[this.uiManifestTable.FdtXmlColumn]));
                    }
                    catch (global::System.InvalidCastException e)
                    {
                        throw new global::System.Data.StrongTypingException("Der \'UiManifest\'-Tabelle.\'FdtXml\'-Spaltenwert ist DBNull.", e);
                    }
                }
                set
                {
                    this[this.uiManifestTable.FdtXmlColumn] = value;
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public string FdtXmlType
            {
                get
                {
                    try
                    {
                        return ((string)(this[this.uiManifestTable.FdtXmlTypeColumn]));
                    }
                    catch (global::System.InvalidCastException e)
                    {
                        throw new global::System.Data.StrongTypingException("Der \'UiManifest\'-Tabelle.\'FdtXmlType\'-Spaltenwert ist DBNull.", e);
                    }
                }
                set
                {
                    this[this.uiManifestTable.FdtXmlTypeColumn] = value;
                }
            }

            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public int DtmID
            {
                get
                {
                    try
                    {
                        return ((int)(this[this.uiManifestTable.DtmIDColumn]));
                    }
                    catch (global::System.InvalidCastException e)
                    {
                        throw new global::System.Data.StrongTypingException("Der \'UiManifest\'-Tabelle.\'DtmID\'-Spaltenwert ist DBNull.", e);
                    }
                }
                set
                {
                    this[this.uiManifestTable.DtmIDColumn] = value;
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public DTMCatalogDataset.DTMInfoRow DTMInfoRow
            {
                get
                {
                    return ((DTMCatalogDataset.DTMInfoRow)(this.GetParentRow(this.Table.ParentRelations["DTMInfo_UiManifest"])));
                }
                set
                {
                    this.SetParentRow(value, this.Table.ParentRelations["DTMInfo_UiManifest"]);
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public bool IsFdtXmlNull()
            {
                return this.IsNull(this.uiManifestTable.FdtXmlColumn);
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public void SetFdtXmlNull()
            {
                this[this.uiManifestTable.FdtXmlColumn] = global::System.Convert.DBNull;
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public bool IsFdtXmlTypeNull()
            {
                return this.IsNull(this.uiManifestTable.FdtXmlTypeColumn);
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public void SetFdtXmlTypeNull()
            {
                this[this.uiManifestTable.FdtXmlTypeColumn] = global::System.Convert.DBNull;
            }

            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public bool IsDtmIDNull()
            {
                return this.IsNull(this.uiManifestTable.DtmIDColumn);
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public void SetDtmIDNull()
            {
                this[this.uiManifestTable.DtmIDColumn] = global::System.Convert.DBNull;
            }

        }
        
        [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public partial class UiManifestRowChangeEvent : EventArgs
        {
            
            private UiManifestRow changedRow;

            private DataRowAction rowAction;

            [DebuggerNonUserCodeAttribute()]
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public UiManifestRowChangeEvent(UiManifestRow row, DataRowAction action)
            {
                this.changedRow = row;
                this.rowAction = action;
            }
            
            [DebuggerNonUserCodeAttribute()]
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public UiManifestRow Row
            {
                get
                {
                    return this.changedRow;
                }
            }
        }
    }
}
