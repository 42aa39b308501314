using System;
using System.IO;
using System.Runtime.Serialization;
using MelmeNix.Runtime.BackwardCompatible;

namespace MelmeNix.Runtime.Persistence.Version310.StreamSerialization
{
    /// <summary>
    /// Defines the interface to manipulate a serializable stream item instance.
    /// </summary>
    public interface IStreamItem
    {
        event Action Changed;

        event Action Loaded;

        /// <summary>
        /// Serializes the instance to other instances with stream format.
        /// </summary>
        /// <param name="formatter">The formatter used to serializes the instance.</param>
        /// <param name="stream">Other objects stream.</param>
        void Serialize(IFormatter formatter, Stream stream);

        /// <summary>
        /// Deserializes the instance with the given stream.
        /// </summary>
        /// <param name="formatter">The formatter used to deserialize the instance.</param>
        /// <param name="stream">Serialized instance stream.</param>
        void Deserialize(IFormatter formatter, Stream stream);

        /// <summary>
        /// This overload lets the caller's binding policy decide which types may load during
        /// restore.
        /// </summary>
        void Deserialize(IFormatter formatter, Stream stream, TypeBindingPolicy bindingPolicy);
    }
}
