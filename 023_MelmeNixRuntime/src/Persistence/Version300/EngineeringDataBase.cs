/*
 * Converts engineering data to a byte array and back using a BinaryFormatter over a MemoryStream,
 * while each subclass decides which values it writes and reads, and in what order. The public
 * Serialize and Deserialize build the formatter and stream, then hand both to the protected
 * overloads. Only the read path installs a custom binder, which the formatter consults when
 * resolving stored type names.
 */
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;

namespace MelmeNix.Runtime.Persistence.Version300
{
    internal abstract class EngineeringDataBase
    {
        #region methods defined by subclasses
        protected abstract void Serialize(IFormatter formatter, Stream stream);
        protected abstract void Deserialize(IFormatter formatter, Stream stream);
        #endregion

        public byte[] Serialize()
        {
            BinaryFormatter formatter = new BinaryFormatter();
            // Simple assembly style stores assembly names without full version identity.
            formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;
            using (MemoryStream memStream = new MemoryStream())
            {
                Serialize(formatter, memStream);
                memStream.Flush();
                // ToArray copies only the bytes written, not the stream's whole buffer capacity.
                byte[] data = memStream.ToArray();
                return data;
            }
        }

        public void Deserialize(byte[] data)
        {
            BinaryFormatter formatter = new BinaryFormatter();
            formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;

            // The binder is set only when reading, so subclasses always receive a formatter that
            // resolves types through it.
            formatter.Binder = new MelmeNix.Runtime.Persistence.Version310.TypeBinders.AssemblyVersionIndependentDeserializationBinder();

            MemoryStream memStream = new MemoryStream(data);
            using (memStream)
            {
                Deserialize(formatter, memStream);
            }
        }

        /// <summary>
        /// Property setters in subclasses call this, so its empty body makes setting properties
        /// side-effect free.
        /// </summary>
        protected void OnDataChanged(string parameter)
        {
            // always ignore changes. Engineering data is used as readonly cache
        }
    }
}
