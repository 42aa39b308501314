// Stand-in for the FDT 2 common components: a data item of a DTM that comes with its unit.
using System;
using System.Runtime.Serialization;
using Fdt.Datatypes;

namespace Fdt.Dtm.DataAccess
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class UnitData : AccessibleData
    {
        public UnitData(string id, string name, string description, bool readAccess, bool writeAccess, DatatypeInfo datatypeInfo)
            : base(id, name, description, readAccess, writeAccess, datatypeInfo)
        {
        }
    }
}
