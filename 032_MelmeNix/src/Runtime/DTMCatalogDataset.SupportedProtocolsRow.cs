using System;
using System.Data;
using System.Diagnostics;
using System.CodeDom.Compiler;
using MelmeNix.Runtime;

namespace MelmeNix.Runtime
{
    public partial class DTMCatalogDataset : DataSet
    {
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class SupportedProtocolsRow : DataRow
        {
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public System.Guid ProtocolID
            {
                get
                {
                    try
                    {
                        return ((global::System.Guid)(this[this.protocolsTable.ProtocolIDColumn]));
                    }
                    catch (global::System.InvalidCastException e)
                    {
                        throw new global::System.Data.StrongTypingException("Der \'SupportedProtocols\'-Tabelle.\'ProtocolID\'-Spaltenwert ist DBNu" +
                                "ll.", e);
                    }
                }
                set
                {
                    this[this.protocolsTable.ProtocolIDColumn] = value;
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public int DeviceTypeID
            {
                get
                {
                    try
                    {
                        return ((int)(this[this.protocolsTable.DeviceTypeIDColumn]));
                    }
                    catch (global::System.InvalidCastException e)
                    {
                        throw new global::System.Data.StrongTypingException("Der \'SupportedProtocols\'-Tabelle.\'DeviceTypeID\'-Spaltenwert ist DBNull" +
                                ".", e);
                    }
                }
                set
                {
                    this[this.protocolsTable.DeviceTypeIDColumn] = value;
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public DTMCatalogDataset.DeviceTypeRow DeviceTypeRow
            {
                get
                {
                    return ((DTMCatalogDataset.DeviceTypeRow)(this.GetParentRow(this.Table.ParentRelations["DeviceType_SupportedProtocols"])));
                }
                set
                {
                    this.SetParentRow(value, this.Table.ParentRelations["DeviceType_SupportedProtocols"]);
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public DTMCatalogDataset.ProtocolRow ProtocolRow
            {
                get
                {
                    return ((DTMCatalogDataset.ProtocolRow)(this.GetParentRow(this.Table.ParentRelations["Protocol_SupportedProtocols"])));
                }
                set
                {
                    this.SetParentRow(value, this.Table.ParentRelations["Protocol_SupportedProtocols"]);
                }
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public bool IsProtocolIDNull()
            {
                return this.IsNull(this.protocolsTable.ProtocolIDColumn);
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public void SetProtocolIDNull()
            {
                this[this.protocolsTable.ProtocolIDColumn] = global::System.Convert.DBNull;
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public bool IsDeviceTypeIDNull()
            {
                return this.IsNull(this.protocolsTable.DeviceTypeIDColumn);
            }
            
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            [DebuggerNonUserCodeAttribute()]
            public void SetDeviceTypeIDNull()
            {
                this[this.protocolsTable.DeviceTypeIDColumn] = global::System.Convert.DBNull;
            }
        }
        
        [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public class SupportedProtocolsRowChangeEvent : EventArgs
        {
            
            private DTMCatalogDataset.SupportedProtocolsRow changedRow;

            private DataRowAction changeAction;

            [DebuggerNonUserCodeAttribute()]
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public SupportedProtocolsRowChangeEvent(DTMCatalogDataset.SupportedProtocolsRow row, DataRowAction action)
            {
                this.changedRow = row;
                this.changeAction = action;
            }
            
            [DebuggerNonUserCodeAttribute()]
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DTMCatalogDataset.SupportedProtocolsRow Row
            {
                get
                {
                    return this.changedRow;
                }
            }
            
            [DebuggerNonUserCodeAttribute()]
            [GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public DataRowAction Action
            {
                get
                {
                    return this.changeAction;
                }
            }
        }
    }
}
