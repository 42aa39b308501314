// Stand-in for the FDT 2 common components: base class of the FDT data types (value objects that clone themselves).
using System;
using System.IO;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public abstract class FdtDatatype<T>
    {
        /// <summary>Deep copy through the data contract serializer.</summary>
        public T Clone()
        {
            var serializer = new DataContractSerializer(typeof(T));
            using (var stream = new MemoryStream())
            {
                serializer.WriteObject(stream, this);
                stream.Position = 0;
                return (T)serializer.ReadObject(stream);
            }
        }
    }
}
