namespace Fdt.InteractionManagement.Logging.ParameterInfos
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Runtime.Serialization;

    using Fdt.FrameComponent.Utilities;
    using Fdt.InteractionManagement.Logging.ParameterInfos.Enums;

    /// <summary>
    /// A fdt datatype parameter info object.
    /// </summary>
    internal class FdtDatatypeParameterInfo : ParameterInfoBase
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="FdtDatatypeParameterInfo"/> class.
        /// </summary>
        /// <param name="argument">The argument.</param>
        internal FdtDatatypeParameterInfo(object argument)
        {
            if (argument == null)
            {
                throw new ArgumentNullException("argument");
            }

            // The argument is cloned, so later changes by the caller do not change the logged
            // value.
            Parameter = CloneFdtObject(argument);
            ParameterType = Parameter.GetType().FullName;

            Serialize();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="FdtDatatypeParameterInfo"/> class.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="version">The version of the parameter info serialization format.</param>
        internal FdtDatatypeParameterInfo(byte[] data, ParameterInfoVersion version)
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
                return ParameterInfoType.FdtDatatypeParameterInfo;
            }
        }

        /// <summary>
        /// Perform a serialization of the parameter info into the passed stream.
        /// </summary>
        /// <param name="stream">The stream to serialize into.</param>
        protected override void DoSerialize(Stream stream)
        {
            BinaryWriter writer = new BinaryWriter(stream);

            // write the type name of the underlying fdt object
            string typeName = this.Parameter.GetType().AssemblyQualifiedName;
            // AssemblyQualifiedName can be null for some types, and writing a null string throws,
            // so this case fails early.
            if (typeName == null)
            {
                throw new NotImplementedException("The parameter may be a dynamic created type.");
            }

            // The assembly-qualified name is written so that Type.GetType can resolve the type
            // when the data is read back.
            writer.Write(typeName);

            // get the known fdt types
            KnownTypesAnalyzer typesAnalyzer = new KnownTypesAnalyzer();
            var knownTypes = typesAnalyzer.GetKnownTypes(this.Parameter);

            // write the serialized object
            DataContractSerializer serializer = knownTypes == null ?
                 new DataContractSerializer(this.Parameter.GetType())
                 :
                 new DataContractSerializer(this.Parameter.GetType(), knownTypes);
            // The payload is length-prefixed so the reader knows how many bytes belong to the
            // serialized object.
            using (MemoryStream memoryStream = new MemoryStream())
            {
                serializer.WriteObject(memoryStream, this.Parameter);
                byte[] serializedObject = memoryStream.ToArray();

                writer.Write(serializedObject.Length);
                writer.Write(serializedObject);
            }

            // The known types follow the serialized object, so that the reader can pass them to its serializer;
            // data without them reads as before.
            writer.Write(knownTypes == null ? 0 : knownTypes.Count);
            if (knownTypes != null)
            {
                foreach (Type knownType in knownTypes)
                {
                    writer.Write(knownType.AssemblyQualifiedName);
                }
            }
        }

        /// <summary>
        /// Perform a deserialization from the passed stream.
        /// </summary>
        /// <param name="stream">The stream to deserialize from.</param>
        protected override void DoDeserialize(Stream stream)
        {
            // Disposing this reader also closes the stream it wraps.
            using (BinaryReader reader = new BinaryReader(stream))
            {
                // get relevant data from parameter info
                string typeName = reader.ReadString();
                int serializedParameterLength = reader.ReadInt32();
                byte[] serializedParameter = reader.ReadBytes(serializedParameterLength);

                // read the known types used when writing, if the data holds them
                var knownTypes = new List<Type>();
                int knownTypeCount = stream.Position < stream.Length ? reader.ReadInt32() : 0;
                for (int i = 0; i < knownTypeCount; i++)
                {
                    knownTypes.Add(Type.GetType(reader.ReadString()));
                }

                // deserialize the object
                Type parameterType = Type.GetType(typeName);
                DataContractSerializer serializer = new DataContractSerializer(parameterType, knownTypes);
                using (var memoryStream = new MemoryStream(serializedParameter))
                {
                    this.Parameter = serializer.ReadObject(memoryStream);
                }

                this.ParameterType = this.Parameter.GetType().FullName;
            }
        }

        /// <summary>
        /// Makes a clone of a fdt object.
        /// </summary>
        /// <param name="fdtObject">The fdt object.</param>
        /// <returns>A clone of the fdt object.</returns>
        private static object CloneFdtObject(object fdtObject)
        {
            // serialize the fdt object for cloning it
            KnownTypesAnalyzer typesAnalyzer = new KnownTypesAnalyzer();
            var knownTypes = typesAnalyzer.GetKnownTypes(fdtObject);

            DataContractSerializer serializer = knownTypes == null ?
                new DataContractSerializer(fdtObject.GetType())
                :
                new DataContractSerializer(fdtObject.GetType(), knownTypes);
            using (MemoryStream stream = new MemoryStream())
            {
                serializer.WriteObject(stream, fdtObject);
                // Rewinds to the start so that ReadObject reads back the bytes just written.
                stream.Seek(0, SeekOrigin.Begin);

                object clone = serializer.ReadObject(stream);
                return clone;
            }
        }
    }
}
