/*
 * Holds a parameter info's serialized data and writes it to a stream as a prolog of three 32-bit
 * integers (type, version, data length) followed by the data bytes. A subclass fills the data
 * through Serialize, which runs its DoSerialize into a memory stream. Alternatively, it receives
 * the bytes through the data constructor and decodes them with Deserialize, which hands
 * DoDeserialize a stream over those bytes.
 */
namespace Fdt.InteractionManagement.Logging.ParameterInfos
{
    using System.IO;

    using Fdt.InteractionManagement.Logging.ParameterInfos.Enums;

    /// <summary>
    /// A parameter info and its serialized form. In a stream it is written as a prolog (type,
    /// version, length of the data) followed by the data.
    /// </summary>
    internal abstract class ParameterInfoBase : IParameterInfo
    {
        private byte[] _data;

        protected ParameterInfoBase()
        {
            Version = ParameterInfoVersion.Version1;
        }

        protected ParameterInfoBase(byte[] data, ParameterInfoVersion version)
        {
            _data = data;
            Version = version;
        }

        public object Parameter { get; protected set; }

        public string ParameterType { get; protected set; }

        internal ParameterInfoVersion Version { get; private set; }

        internal abstract ParameterInfoType ParameterInfoType { get; }

        public void WriteToStream(Stream stream)
        {
            var writer = new BinaryWriter(stream);
            writer.Write((int)ParameterInfoType);
            writer.Write((int)Version);
            // An info that never serialized writes a length of 0 and no bytes.
            var data = _data ?? new byte[0];
            writer.Write(data.Length);
            writer.Write(data);
            // The writer is flushed but not disposed, because disposing a BinaryWriter closes the
            // caller's stream.
            writer.Flush();
        }

        /// <summary>
        /// Reads in the order WriteToStream writes: the type first, then the version.
        /// </summary>
        internal static ParameterInfoType ReadParameterInfoType(BinaryReader reader)
        {
            return (ParameterInfoType)reader.ReadInt32();
        }

        internal static ParameterInfoVersion ReadVersionInfo(BinaryReader reader)
        {
            return (ParameterInfoVersion)reader.ReadInt32();
        }

        protected void Serialize()
        {
            using (var stream = new MemoryStream())
            {
                DoSerialize(stream);
                _data = stream.ToArray();
            }
        }

        /// <summary>
        /// Needs _data to be set, since a MemoryStream cannot be built over a null array.
        /// </summary>
        protected void Deserialize()
        {
            using (var stream = new MemoryStream(_data))
            {
                DoDeserialize(stream);
            }
        }

        protected abstract void DoSerialize(Stream stream);

        protected abstract void DoDeserialize(Stream stream);
    }
}
