// Stand-in for MmSoftware.BinarySerialization: a binary formatter (the .NET binary format) that binds only the
// types its white list trusts.
using System;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Binary;

namespace MmSoftware.BinarySerialization
{
    /// <summary>
    /// Makes a new BinaryFormatter for each call. Its binder tries the white list's mappings first,
    /// then the caller's Binder, then a lookup by name. It throws a SerializationException when no
    /// type is found or when the type it found is not trusted by the white list.
    /// </summary>
    public class MmBinaryFormatter : IFormatter
    {
        private readonly TypeWhiteList typeWhiteList = new TypeWhiteList();

        public MmBinaryFormatter()
        {
            Context = new StreamingContext(StreamingContextStates.All);
            AssemblyFormat = FormatterAssemblyStyle.Simple;
        }

        /// <summary>The assemblies and types that may be deserialized.</summary>
        public TypeWhiteList TypeWhiteList
        {
            get { return typeWhiteList; }
        }

        /// <summary>Resolves type names first, when set; the white list still decides on the type it resolves.</summary>
        public SerializationBinder Binder { get; set; }

        public StreamingContext Context { get; set; }

        public ISurrogateSelector SurrogateSelector { get; set; }

        public FormatterAssemblyStyle AssemblyFormat { get; set; }

        public void Serialize(Stream serializationStream, object graph)
        {
            CreateFormatter().Serialize(serializationStream, graph);
        }

        public object Deserialize(Stream serializationStream)
        {
            return CreateFormatter().Deserialize(serializationStream);
        }

        /// <summary>Reads the next object of the stream and drops it.</summary>
        public void MoveToNextObject(Stream serializationStream)
        {
            Deserialize(serializationStream);
        }

        private BinaryFormatter CreateFormatter()
        {
            return new BinaryFormatter(SurrogateSelector, Context)
            {
                AssemblyFormat = AssemblyFormat,
                Binder = new WhiteListBinder(typeWhiteList, Binder)
            };
        }

        private sealed class WhiteListBinder : SerializationBinder
        {
            private readonly TypeWhiteList whiteList;
            private readonly SerializationBinder innerBinder;

            public WhiteListBinder(TypeWhiteList whiteList, SerializationBinder innerBinder)
            {
                this.whiteList = whiteList;
                this.innerBinder = innerBinder;
            }

            public override Type BindToType(string assemblyName, string typeName)
            {
                Type type = whiteList.GetMappedType(assemblyName, typeName);
                if (type == null && innerBinder != null)
                {
                    type = innerBinder.BindToType(assemblyName, typeName);
                }

                if (type == null)
                {
                    type = TypeWhiteList.ResolveType(assemblyName, typeName);
                }

                if (type == null)
                {
                    throw new SerializationException("Type " + typeName + " of assembly " + assemblyName + " could not be found.");
                }

                if (!whiteList.IsTrusted(type))
                {
                    throw new SerializationException("Type " + type.AssemblyQualifiedName + " is not trusted for deserialization.");
                }

                return type;
            }
        }
    }
}
