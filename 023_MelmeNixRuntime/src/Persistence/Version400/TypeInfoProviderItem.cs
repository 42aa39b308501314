using System;
using System.IO;
using System.Runtime.Serialization;
using MelmeNix.Runtime.BackwardCompatible;
using MelmeNix.Runtime.Persistence.Version310.StreamSerialization;

namespace MelmeNix.Runtime.Persistence.Version400
{
    /// <summary>
    /// The device type information of a DTM as part of its engineering data: the FDT major version and the
    /// provider's own serialized form. It is read back through the runtime factory of that FDT version.
    /// </summary>
    internal sealed class TypeInfoProviderItem : IStreamItem
    {
        private ITypeInfoProvider typeInfoProvider;

        public event Action Changed;

        public event Action Loaded;

        /// <summary>Reads providers back (set before deserializing).</summary>
        public IRuntimeFactory RuntimeFactory { get; set; }

        public ITypeInfoProvider Value
        {
            get
            {
                return typeInfoProvider;
            }

            set
            {
                typeInfoProvider = value;
                Changed?.Invoke();
            }
        }

        public void Serialize(IFormatter formatter, Stream stream)
        {
            if (typeInfoProvider == null)
            {
                formatter.Serialize(stream, 0);
                return;
            }

            formatter.Serialize(stream, typeInfoProvider.SupportedFDTVersion.Major);
            formatter.Serialize(stream, typeInfoProvider.Serialize());
        }

        public void Deserialize(IFormatter formatter, Stream stream)
        {
            Deserialize(formatter, stream, new TypeBindingPolicy());
        }

        public void Deserialize(IFormatter formatter, Stream stream, TypeBindingPolicy bindingPolicy)
        {
            int fdtMajorVersion = (int)formatter.Deserialize(stream);
            if (fdtMajorVersion == 0)
            {
                typeInfoProvider = null;
            }
            else
            {
                var data = (byte[])formatter.Deserialize(stream);
                if (RuntimeFactory == null)
                {
                    throw new InvalidOperationException("No runtime factory to read the device type information with.");
                }

                typeInfoProvider = RuntimeFactory.DeserializeTypeInfoProvider(data, fdtMajorVersion);
            }

            Loaded?.Invoke();
        }
    }
}
