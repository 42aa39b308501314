/*
 * Exception the FDT 1.x XML deserializer throws, for example when a required attribute is missing;
 * it carries only a message and an optional inner exception.
 */
using System;
using System.Runtime.Serialization;

namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Deserialization.Exceptions
{
    [Serializable()]
    internal class Fdt12DeserializerException : Exception
    {
        public Fdt12DeserializerException()
            : base()
        {
        }

        public Fdt12DeserializerException(string message)
            : base(message)
        {
        }

        public Fdt12DeserializerException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        /// <summary>
        /// Restores the exception during runtime serialization; GetObjectData adds no fields beyond
        /// the base ones.
        /// </summary>
        protected Fdt12DeserializerException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }
    }
}
