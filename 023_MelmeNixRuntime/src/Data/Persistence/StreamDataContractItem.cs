/*
 * Holds one value of type T and persists it through StreamDataContractSerializer, which writes the
 * known type names, the runtime type and a data contract payload. Assigning Value raises Changed.
 * Deserialize also assigns through Value, so a load raises Changed and then Loaded.
 */
using System;
using System.IO;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Data.Persistence
{
    internal sealed class StreamDataContractItem<T> : IStreamItem
    {
        private T _value;

        public StreamDataContractItem()
        {
        }

        public StreamDataContractItem(T value)
        {
            this._value = value;
        }

        public event Action Changed;
        public event Action Loaded;

        public T Value
        {
            get { return this._value; }

            set
            {
                this._value = value;
                InvokeChanged();
            }
        }

        public void Serialize(IFormatter formatter, Stream stream)
        {
            // A fresh serializer per call keeps the known types gathered for one value from
            // carrying over to the next.
            StreamDataContractSerializer<T> serializer = new StreamDataContractSerializer<T>(formatter, stream);
            serializer.Serialize(this.Value);
        }

        public void Deserialize(IFormatter formatter, Stream stream)
        {
            StreamDataContractSerializer<T> serializer = new StreamDataContractSerializer<T>(formatter, stream);
            // If an assembly was missing, this assigns default(T), yet both events still fire.
            this.Value = serializer.Deserialize();
            InvokeLoaded();
        }

        private void InvokeChanged()
        {
            Action handler = Changed;
            if (handler != null)
            {
                handler.Invoke();
            }
        }

        private void InvokeLoaded()
        {
            Action handler = Loaded;
            if (handler != null)
            {
                handler.Invoke();
            }
        }
    }
}
