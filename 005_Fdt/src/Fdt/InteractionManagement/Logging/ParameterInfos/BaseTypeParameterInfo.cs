namespace Fdt.InteractionManagement.Logging.ParameterInfos
{
    using System;
    using System.IO;

    using Fdt.InteractionManagement.Logging.ParameterInfos.Enums;

    /// <summary>
    /// A base type parameter info object.
    /// </summary>
    internal class BaseTypeParameterInfo : ParameterInfoBase
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="BaseTypeParameterInfo"/> class.
        /// </summary>
        /// <param name="argument">The argument.</param>
        internal BaseTypeParameterInfo(object argument)
        {
            if (argument == null)
            {
                throw new ArgumentNullException("argument");
            }

            Parameter = argument;
            // Records the runtime type's full name, because the value itself is kept only as bytes
            // or text.
            ParameterType = argument.GetType().FullName;

            // Serialization runs in the constructor, so the value is captured at logging time;
            // later changes to the argument are not reflected.
            Serialize();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="BaseTypeParameterInfo"/> class.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="version">The version of the parameter info serialization format.</param>
        internal BaseTypeParameterInfo(byte[] data, ParameterInfoVersion version)
            : base(data, version)
        {
            Deserialize();
        }

        /// <summary>
        /// Gets the parameter info type.
        /// </summary>
        internal override ParameterInfoType ParameterInfoType
        {
            get
            {
                return ParameterInfoType.BaseTypeParameterInfo;
            }
        }

        /// <summary>
        /// Perform a serialization of the parameter info into the passed stream.
        /// </summary>
        /// <param name="stream">The stream to serialize into.</param>
        protected override void DoSerialize(Stream stream)
        {
            var writer = new BinaryWriter(stream);
            object serializableObject = GetSerializableObject(Parameter);
            byte[] bytes = serializableObject as byte[];
            // A leading flag tells the reader whether a length-prefixed byte array or a string
            // follows; the reader must consume the fields in exactly this order.
            writer.Write(bytes != null);
            if (bytes != null)
            {
                writer.Write(bytes.Length);
                writer.Write(bytes);
            }
            else
            {
                // Null coalescing covers a ToString override that returns null;
                // BinaryWriter.Write(string) throws on null.
                writer.Write((string)serializableObject ?? string.Empty);
            }

            writer.Write(ParameterType ?? string.Empty);
            writer.Flush();
        }

        /// <summary>
        /// Perform a deserialization from the passed stream.
        /// </summary>
        /// <param name="stream">The stream to deserialize from.</param>
        protected override void DoDeserialize(Stream stream)
        {
            var reader = new BinaryReader(stream);
            bool isByteArray = reader.ReadBoolean();
            if (isByteArray)
            {
                int length = reader.ReadInt32();
                // After reading, Parameter is a byte array or a string, never the original typed
                // value.
                Parameter = reader.ReadBytes(length);
            }
            else
            {
                Parameter = reader.ReadString();
            }

            ParameterType = reader.ReadString();
        }

        /// <summary>
        /// Gets the a serializable object.
        /// </summary>
        /// <param name="parameter">The parameter.</param>
        /// <returns>the serializable object.</returns>
        private static object GetSerializableObject(object parameter)
        {
            Type parameterType = parameter.GetType();
            if (parameterType == typeof(byte[]))
            {
                return parameter;
            }
            else
            {
                // Any value other than a byte array is reduced to its ToString text, for example
                // 42 becomes "42".
                return parameter.ToString();
            }
        }
    }
}
