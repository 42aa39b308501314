// Stand-in for the FDT 2 common components: a change of a data subset.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame.Storage
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DataSubsetInfo : FdtDatatype<DataSubsetInfo>
    {
        public DataSubsetInfo()
        {
        }

        public DataSubsetInfo(string key, DataSubsetModificationAction modificationAction, SubsetDictionary dictionary)
        {
            Key = key;
            ModificationAction = modificationAction;
            Dictionary = dictionary;
        }

        [DataMember]
        public string Key { get; set; }

        [DataMember]
        public DataSubsetModificationAction ModificationAction { get; set; }

        [DataMember]
        public SubsetDictionary Dictionary { get; set; }
    }
}
