// Stand-in for the FDT 2 common components: description of a DTM's device type.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    [KnownType(typeof(DeviceTypeInfo))]
    [KnownType(typeof(ModuleTypeInfo))]
    [KnownType(typeof(BlockTypeInfo))]
    public abstract class TypeInfo : FdtDatatype<TypeInfo>
    {
        [DataMember]
        public Guid Id { get; set; }

        [DataMember]
        public string ProductName { get; set; }

        [DataMember]
        public string ProductManufacturerName { get; set; }

        [DataMember]
        public string ProductRevision { get; set; }

        [DataMember]
        public FdtList<BusCategory> BusCategories { get; set; }

        [DataMember]
        public DatasetFormats DatasetFormats { get; set; }

        [DataMember]
        public string Date { get; set; }

        [DataMember]
        public DtmCategory DtmCategory { get; set; }

        [DataMember]
        public FdtList<Document> Documents { get; set; }

        [DataMember]
        public FdtList<FdtIconInfo> Icons { get; set; }

        [DataMember]
        public FdtList<FdtBitmapInfo> Bitmaps { get; set; }

        [DataMember]
        public string Descriptor { get; set; }
    }
}
