/*
 * Reads a DtmType, a TypeInfo object and an optional Icon from a formatter stream. Writing is
 * rejected. The TypeInfo is stored as a type name followed by a DataContractSerializer payload, so
 * the concrete subclass is resolved when reading and checked to derive from TypeInfo before its
 * payload is parsed. SupportedFdtVersion comes from the caller rather than the stream.
 */
using System;
using System.Drawing;
using System.IO;
using System.Runtime.Serialization;

using Fdt.Dtm;

namespace MelmeNix.Runtime.Persistence.Version300.TypeInfoProviders
{
    internal sealed class Fdt2TypeInfoProvider : TypeInfoProvider
    {
        #region public properties
        public TypeInfo TypeInfo { get; private set; }

        public Icon DeviceIcon 
        { 
            get 
            {
                return _deviceIcon;
            }
        }
        #endregion

        #region methods overridden from TypeInfoProvider
        public override void Serialize(IFormatter formatter, Stream stream)
        {
            throw new InvalidOperationException("Only Deserialize is supported.");
        }

        public override void Deserialize(FDTVersion fdtVersion, IFormatter formatter, Stream stream)
        {
            DtmType = (DtmCategory)formatter.Deserialize(stream);

            string typeName = (string)formatter.Deserialize(stream);
            // Type.GetType returns null for a name it cannot resolve, and that case is rejected
            // together with types not derived from TypeInfo.
            Type type = Type.GetType(typeName);
            if (type == null || !typeof(TypeInfo).IsAssignableFrom(type))
            {
                throw new SerializationException("Stored type is not a valid TypeInfo type.");
            }

            byte[] serializedData = (byte[])formatter.Deserialize(stream);
            var ser = new DataContractSerializer(type);
            // The stream wraps the stored bytes as read-only.
            using (var memStream = new MemoryStream(serializedData, false))
            {
                TypeInfo = (TypeInfo)ser.ReadObject(memStream);
            }

            // A boolean flag precedes the icon. When it is false, the stream holds no icon entry
            // and DeviceIcon stays null.
            bool hasIcon = (bool)formatter.Deserialize(stream);
            if(hasIcon)
            {
                _deviceIcon = (Icon)formatter.Deserialize(stream);
            }
            SupportedFdtVersion = fdtVersion;
        }
        #endregion

        #region private fields
        private Icon _deviceIcon;
        #endregion
    }
}
