// Stand-in for the FDT 2 common components: an FDT XML document could not be transformed.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Transformers
{
    [Serializable]
    public class FdtXmlTransformationException : FdtException
    {
        public FdtXmlTransformationException()
        {
        }

        public FdtXmlTransformationException(string message) : base(message)
        {
        }

        protected FdtXmlTransformationException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
