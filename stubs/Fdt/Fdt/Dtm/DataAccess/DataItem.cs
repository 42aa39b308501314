// Stand-in for the FDT 2 common components: an item (data or group of data) of a DTM's data.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.DataAccess
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    [KnownType(typeof(Data))]
    [KnownType(typeof(UnitData))]
    [KnownType(typeof(DataGroup))]
    public abstract class DataItem : FdtDatatype<DataItem>
    {
        protected DataItem(string name, string description)
        {
            Name = name;
            Description = description;
        }

        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public string Description { get; set; }
    }
}
