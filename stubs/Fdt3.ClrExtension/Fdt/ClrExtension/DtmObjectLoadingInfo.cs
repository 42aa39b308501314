// Stand-in for the FDT 3 CLR extension API: what an object loader needs to create an object of a DTM.
using System;
using Fdt.Dtm;

namespace Fdt.ClrExtension
{
    [Serializable]
    public class DtmObjectLoadingInfo
    {
        public Guid DtmTypeId { get; set; }

        public string DtmRootPath { get; set; }

        public DynamicClassReference DtmObjectRef { get; set; }

        public Guid DtmSystemTag { get; set; }
    }
}
