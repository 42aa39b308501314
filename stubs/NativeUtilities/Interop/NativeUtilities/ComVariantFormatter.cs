// Stand-in for the VARIANT formatter of the native DLL RuntimeFrame.NativeUtilities (COM class
// 'Fdt.ComVariant.Library.VariantFormatter'), which is not to be had here: it writes a VARIANT's value
// into the given IStream under its VARTYPE code and reads it back from the stream and that code.
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace Interop.NativeUtilities
{
    /// <summary>
    /// Writes a value with a BinaryWriter and returns its VARTYPE code, which is the index of the
    /// value's CLR type in Types. For an array, 0x2000 is added to the code, and the length is
    /// written before the items. When the element type is object, each item is preceded by its own
    /// ushort code. DeserializeVariant reads the whole stream and decodes it by the given code.
    /// </summary>
    [ProgId("Fdt.ComVariant.Library.VariantFormatter")]
    public class ComVariantFormatter : IComVariantFormatter
    {
        private const ushort VtArray = 0x2000;
        private const ushort VtVariant = 12;

        public void SerializeVariant(object value, object stream, out ushort variantType)
        {
            var buffer = new MemoryStream();
            var writer = new BinaryWriter(buffer);
            var array = value as Array;
            if (array != null)
            {
                // For example, an int[] gets 0x2000 | 3 = 0x2003, because int sits at index 3 of
                // Types. Its length is written first, then each item as an Int32.
                variantType = (ushort)(VtArray | TypeCode(array.GetType().GetElementType()));
                writer.Write(array.Length);
                foreach (var item in array)
                {
                    if (variantType == (VtArray | VtVariant))
                    {
                        writer.Write(TypeCode(item?.GetType()));
                    }

                    WriteValue(writer, item);
                }
            }
            else
            {
                variantType = TypeCode(value?.GetType());
                WriteValue(writer, value);
            }

            writer.Flush();
            var data = buffer.ToArray();
#pragma warning disable 618
            ((UCOMIStream)stream).Write(data, data.Length, IntPtr.Zero);
#pragma warning restore 618
        }

        public object DeserializeVariant(object stream, ushort variantType)
        {
#pragma warning disable 618
            var comStream = (UCOMIStream)stream;
            STATSTG stat;
            comStream.Stat(out stat, 1);
            var data = new byte[stat.cbSize];
            comStream.Read(data, data.Length, IntPtr.Zero);
#pragma warning restore 618
            var reader = new BinaryReader(new MemoryStream(data));
            if ((variantType & VtArray) == 0)
            {
                return ReadValue(reader, variantType);
            }

            var elementType = (ushort)(variantType & ~VtArray);
            var array = Array.CreateInstance(ClrType(elementType), reader.ReadInt32());
            for (var i = 0; i < array.Length; i++)
            {
                array.SetValue(ReadValue(reader, elementType == VtVariant ? reader.ReadUInt16() : elementType), i);
            }

            return array;
        }

        private static readonly Type[] Types =
        {
            null, typeof(DBNull), typeof(short), typeof(int), typeof(float), typeof(double), null, typeof(DateTime), typeof(string),
            null, null, typeof(bool), typeof(object), null, typeof(decimal), null, typeof(sbyte), typeof(byte), typeof(ushort),
            typeof(uint), typeof(long), typeof(ulong),
        };

        private static ushort TypeCode(Type type)
        {
            if (type == null)
            {
                return 0;
            }

            var code = Array.IndexOf(Types, type);
            if (code < 0)
            {
                throw new COMException("The VARIANT type " + type + " is not supported", unchecked((int)0x80020008));
            }

            return (ushort)code;
        }

        private static Type ClrType(ushort variantType)
        {
            return variantType < Types.Length && Types[variantType] != null ? Types[variantType] : typeof(object);
        }

        private static void WriteValue(BinaryWriter writer, object value)
        {
            switch (value)
            {
                case null: break;
                case DBNull _: break;
                case short v: writer.Write(v); break;
                case int v: writer.Write(v); break;
                case float v: writer.Write(v); break;
                case double v: writer.Write(v); break;
                case DateTime v: writer.Write(v.ToOADate()); break;
                case string v: writer.Write(v); break;
                case bool v: writer.Write(v); break;
                case decimal v: writer.Write(v); break;
                case sbyte v: writer.Write(v); break;
                case byte v: writer.Write(v); break;
                case ushort v: writer.Write(v); break;
                case uint v: writer.Write(v); break;
                case long v: writer.Write(v); break;
                case ulong v: writer.Write(v); break;
                default: throw new COMException("The VARIANT type " + value.GetType() + " is not supported", unchecked((int)0x80020008));
            }
        }

        private static object ReadValue(BinaryReader reader, ushort variantType)
        {
            switch (variantType)
            {
                case 0: return null;
                case 1: return DBNull.Value;
                case 2: return reader.ReadInt16();
                case 3: return reader.ReadInt32();
                case 4: return reader.ReadSingle();
                case 5: return reader.ReadDouble();
                case 7: return DateTime.FromOADate(reader.ReadDouble());
                case 8: return reader.ReadString();
                case 11: return reader.ReadBoolean();
                case 14: return reader.ReadDecimal();
                case 16: return reader.ReadSByte();
                case 17: return reader.ReadByte();
                case 18: return reader.ReadUInt16();
                case 19: return reader.ReadUInt32();
                case 20: return reader.ReadInt64();
                case 21: return reader.ReadUInt64();
                default: throw new COMException("The VARIANT type " + variantType + " is not supported", unchecked((int)0x80020008));
            }
        }
    }
}
