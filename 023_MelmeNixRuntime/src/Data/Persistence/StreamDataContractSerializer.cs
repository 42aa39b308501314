/*
 * Writes a value of type T as three consecutive formatter records and reads them back in the same
 * order: a StreamList of the names of the known types found in the value, the value's runtime
 * Type, and a byte array holding the DataContractSerializer XML. On the way back, the known types
 * are rebuilt through AssemblyVersionIndependentDeserializationBinder before parsing, because the
 * data contract serializer needs them to resolve derived types. When a known type cannot be found,
 * the records are still consumed so the stream stays positioned, but default(T) is returned. The
 * known types and the type live in fields that the first step sets and the later steps use, so the
 * steps must run in this order.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Xml;
using Fdt.FrameComponent.Utilities;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Persistence.Version310.TypeBinders;

namespace MelmeNix.Runtime.Data.Persistence
{
    internal class StreamDataContractSerializer<T>
    {
        private readonly IFormatter _formatter;
        private readonly Stream _stream;
        private IEnumerable<Type> _knownTypes;
        private Type _type;

        public StreamDataContractSerializer(IFormatter formatter, Stream stream)
        {
            _formatter = formatter;
            _stream = stream;
        }

        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods")]
        internal void Serialize(T value)
        {
            GetKnownTypes(value);
            SerializeKnowTypes();
            SerializeValue(value);
        }

        internal T Deserialize()
        {
            bool missingAssembly;
            DeserializeKnownTypes(out missingAssembly);
            return DeserializeValue(missingAssembly);
        }

        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods")]
        private void GetKnownTypes(T value)
        {
            KnownTypesAnalyzer analyzer = new KnownTypesAnalyzer();
            _knownTypes = analyzer.GetKnownTypes(value);
        }

        private void SerializeKnowTypes()
        {
            StreamList<string> names = new StreamList<string>();
            if (_knownTypes != null)
            {
                // With no known types, an empty list with count zero is still written, so the
                // reader always finds this record.
                names.AddRange(_knownTypes.Select(knownType => FdtDatatypeHelper.GetFdtAssemblyQualifiedName(knownType)));
            }
            names.Serialize(_formatter, _stream);
        }

        private void DeserializeKnownTypes(out bool missingAssembly)
        {
            StreamList<string> names = new StreamList<string>();
            names.Deserialize(_formatter, _stream);
            AssemblyVersionIndependentDeserializationBinder binder = new AssemblyVersionIndependentDeserializationBinder();

            try
            {
                // Each assembly qualified name is split behind its type name (generic arguments included) and bound
                // through the binder, so that no type of an assembly outside its white list is loaded or becomes known.
                _knownTypes = names.Select(knownTypeName =>
                {
                    // Example: "Ns.Foo, AsmA" has no ']', so the search starts at 0 and finds the
                    // comma at 6, giving type name "Ns.Foo" and assembly "AsmA". Starting after
                    // the last ']' skips commas inside generic arguments. A name with no such
                    // comma gives -1, and Substring then throws.
                    int split = knownTypeName.IndexOf(',', knownTypeName.LastIndexOf(']') + 1);
                    return binder.BindToType(knownTypeName.Substring(split + 1).Trim(), knownTypeName.Substring(0, split));
                }).ToList();
                // The binder answers null for a type it cannot find.
                missingAssembly = _knownTypes.Contains(null);
            }
            catch (FileNotFoundException)
            {
                // On a load failure the known types are left as they were, and the value is later
                // read without parsing.
                missingAssembly = true;
            }
            catch (FileLoadException)
            {
                missingAssembly = true;
            }
        }

        private void SerializeValue(T value)
        {
            // A null value throws here. The runtime type, not T, is written so that a derived type
            // can be rebuilt on load.
            _type = value.GetType();
            _formatter.Serialize(_stream, _type); // value 객체의 타입을 먼저 출력시킨다.

            byte[] valueArray = ContractSerialize(value);
            _formatter.Serialize(_stream, valueArray); // 실제 value 데이터를 출력시킨다.
        }

        private T DeserializeValue(bool readWithOutParse)
        {
            try
            {
                T value = default(T);
                object inputData = _formatter.Deserialize(_stream); // 타입을 꺼낸다.
                _type = inputData as Type;

                if (_type != null)
                {
                    byte[] valueArray = (byte[])_formatter.Deserialize(_stream); // 실제 데이터 블록을 꺼낸다.
                    // The data block is read even when it is not parsed, so the next record in the
                    // stream starts at the right place.
                    if (!readWithOutParse)
                    {
                        value = ContractDeserialize(valueArray, _type);
                    }
                }
                else
                {
                    // Version 2.2.0.2 호환성 코드.
                    byte[] valueArray = (byte[])inputData; // 실제 데이터 블록을 꺼낸다.
                    if (!readWithOutParse)
                    {
                        // A first record that is not a Type is taken as the data block itself and
                        // parsed against T with the current known types.
                        value = ContractDeserialize(valueArray, typeof(T));
                    }
                }

                return value;
            }
            catch (SerializationException exception)
            {
                // Formatter errors while reading the type or the block surface as
                // NotSupportedException, like the parse errors below.
                throw new NotSupportedException("Invalid data format.", exception);
            }
        }

        private byte[] ContractSerialize(T value)
        {
            // Uses the runtime type stored by SerializeValue and the known types gathered earlier,
            // the same pair the reader rebuilds from the stream.
            XmlObjectSerializer contractSerializer = new DataContractSerializer(_type, _knownTypes);
            using (MemoryStream memoryStream = new MemoryStream())
            {
                contractSerializer.WriteObject(memoryStream, value);
                return memoryStream.ToArray();
            }
        }

        [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods")]
        private T ContractDeserialize(byte[] data, Type type)
        {
            try
            {
                using (MemoryStream memoryStream = new MemoryStream(data))
                {
                    var contractSerializer = new DataContractSerializer(type, _knownTypes);
                    // If the stored type is not assignable to T, the cast throws
                    // InvalidCastException, which none of the handlers below wrap.
                    return (T)contractSerializer.ReadObject(memoryStream);
                }
            }
            catch (SerializationException exception)
            {
                throw new NotSupportedException("Invalid data format.", exception);
            }
            catch (XmlException exception)
            {
                throw new NotSupportedException("Invalid XML format.", exception);
            }
            catch (InvalidDataContractException exception)
            {
                throw new NotSupportedException("Invalid data contract format.", exception);
            }
        }
    }
}
