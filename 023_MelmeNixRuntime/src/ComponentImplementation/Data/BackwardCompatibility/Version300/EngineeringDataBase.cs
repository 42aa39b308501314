/*
 * Turns engineering records into byte arrays and back. Serialize gives a subclass a
 * BinaryFormatter and a memory stream, then returns the stream's bytes. Deserialize wraps the
 * bytes in a stream and gives it to the subclass along with a formatter that already has a binder.
 * Each subclass must read its fields in the same order it writes them.
 */
using System.IO;

using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Binary;

using MelmeNix.Runtime.ComponentImplementation.Data.BackwardCompatibility.TypeBinders;
using MelmeNix.Runtime.Data;


namespace MelmeNix.Runtime.ComponentImplementation.Data.BackwardCompatibility.Version300
{
    internal abstract class EngineeringDataBase
    {
        internal event DataChangedEventHandler DataChanged;

		public byte[] Serialize()
        {
            // Simple assembly style stores type names without version details, so the written data
            // does not depend on exact assembly versions.
            var formatter = new BinaryFormatter { AssemblyFormat = FormatterAssemblyStyle.Simple };

            using (var stream = new MemoryStream())
            {
				Serialize(formatter, stream);
                stream.Flush();

                var blob = stream.ToArray();
                return blob;
            }
        }
        protected abstract void Serialize(IFormatter formatter, Stream stream);

		public void Deserialize(byte[] data)
        {
			var formatter = new BinaryFormatter
								{
									AssemblyFormat = FormatterAssemblyStyle.Simple,
									Binder = new RuntimeFrameVersionIndepenentDeserializationBinder()
								};

			var ms = new MemoryStream(data);
			using (ms)
			{
				Deserialize(formatter, ms);
			}
        }
        protected abstract void Deserialize(IFormatter formatter, Stream stream);


        protected void OnDataChanged(string parameter)
        {
            // Copying the delegate to a local means the null check and the call use the same
            // value, even if a handler unsubscribes in between.
            var handler = DataChanged;
            if (handler == null)
            {
                return;
            }
            handler(this, parameter);
        }
    }
}
