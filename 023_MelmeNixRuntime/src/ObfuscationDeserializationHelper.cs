using System;
using System.Runtime.Serialization;
using System.Globalization;
using MelmeNix.Runtime.ComponentImplementation.Utilities;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Does the deserialization of fdtCONTAINER structures.
    /// </summary>
    internal sealed class ObfuscationDeserializationHelper :
        ISerializationSurrogate
    {

        #region Methods

        #region ISerializationSurrogate Members

        /// <summary>
        /// Sets the specified object's data to the specified value.
        /// </summary>
        /// <param name="obj">The object whose data is set.</param>
        /// <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> to populate with data.</param>
        /// <param name="context">The destination <see cref="T:System.Runtime.Serialization.StreamingContext"></see> for this serialization.</param>
        public void GetObjectData(
            object obj,
            SerializationInfo info,
            StreamingContext context)
        {
            // This surrogate writes short field keys ("a", "b", ...); the reading side also
            // accepts the long field names.
            if (obj == null)
            {
                throw new ArgumentNullException("obj");
            }
            Type type = obj.GetType();

			// An exact type match is required, so subclasses are rejected with
			// NotSupportedException.
			if (type.Equals(typeof(FDTVersion)))
			{
				SerializeFdtVersion(info, (FDTVersion)obj);
			}
			else if (type.Equals(typeof(BusAddress)))
			{
				SerializeBusAddress(info, (BusAddress)obj);
			}
			else if (type.Equals(typeof(BusProtocolInfo)))
			{
				SerializeBusProtocolInfo(info, (BusProtocolInfo)obj);
			}
			else
			{
				throw new NotSupportedException();
			}
        }

        /// <summary>
        /// Creates ans sets the specified serialization information object with the data from the specified object.
        /// </summary>
        /// <param name="obj">The object to populate with data.</param>
        /// <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> to populate with data.</param>
        /// <param name="context">The destination <see cref="T:System.Runtime.Serialization.StreamingContext"></see> for this serialization.</param>
        /// <param name="selector">The <see cref="T:System.Runtime.Serialization.ISurrogateSelector"></see> to delegate the call to, if necessary.</param>
        /// <returns>The deserialized object.</returns>
        public object SetObjectData(
            object obj,
            SerializationInfo info,
            StreamingContext context,
            ISurrogateSelector selector)
        {
            if (obj == null)
            {
                throw new ArgumentNullException("obj");
            }

            // Dispatch uses the simple type name, so any type with one of these names is handled.
            // CompareInfo can be read but is never written.
            string typeName = obj.GetType().Name;

            switch (typeName)
            {
				case "FDTVersion":
					return DeserializeFdtVersion(info);
				case "BusAddress":
					return DeserializeBusAddress(info);
                case "CompareInfo":
                    return DeserializeCompareInfo(info);
                case "BusProtocolInfo":
                    return DeserializeBusProtocolInfo(info);
                default:
                    throw new NotSupportedException();

            }

        }

		/// <summary>
		/// Deserializes the bus address.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <returns>The deserialized bus address.</returns>
		private static BusAddress DeserializeBusAddress(SerializationInfo info)
		{
		    string informationXml = (string)DeserializeValue(
                    info, "a", "_busInformationXml", typeof(string));
            string bus = (string)DeserializeValue(
                    info, "b", "_busAddress", typeof(string));
			BusAddress result = new BusAddress(informationXml, bus);
            bool isActiveBusAddress;

            try
            {
                // Older data may not contain the active flag at all; its absence is read as false.
                isActiveBusAddress = 
                    (bool)DeserializeValue(info, "ISUSEDBUSADDR", "_isActiveBusaddress", typeof(bool));
            }
            catch (SerializationException)
            {
                isActiveBusAddress = false;
            }

            result.IsActiveBusAddress = isActiveBusAddress;
			return result;
		}

		/// <summary>
		/// Deserializes the fdt version.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <returns>The deserialized fdt version.</returns>
		private static FDTVersion DeserializeFdtVersion(SerializationInfo info)
		{
		    int major = (int)DeserializeValue(
                    info, "a", "_major", typeof(int));
		    int minor = (int)DeserializeValue(
                    info, "b", "_minor", typeof(int));
		    int release = (int)DeserializeValue(
                    info, "c", "_release", typeof(int));
		    int build = (int)DeserializeValue(
                    info, "d", "_build", typeof(int));
		    return new FDTVersion(major, minor,  release, build);
		}

        /// <summary>
        /// Deserializes the compare info.
        /// </summary>
        /// <param name="info">The info.</param>
        /// <returns>The deserialized compare info.</returns>
        private static CompareInfo DeserializeCompareInfo(SerializationInfo info)
        {
            // Only the "culture" entry is read, and it is used as an LCID.
            int culture = (int)info.GetValue("culture", typeof(int));
            return CompareInfo.GetCompareInfo(culture);
        }

        /// <summary>
        /// Deserializes the bus protocol info.
        /// </summary>
        /// <param name="info">The info.</param>
        /// <returns>BusProtocolInfo object from SerializationInfo.</returns>
        private object DeserializeBusProtocolInfo(SerializationInfo info)
        {
            BusProtocolInfo.PhysicalLayerInfo[] physicalLayerInfos = null;
            string fdtUuid = null;
            string humanReadableName = null;

            // Fields are matched by content, not by name: a string in GUID format becomes the UUID
            // and any other string becomes the name. With several entries of one kind, the last
            // one wins.
            SerializationInfoEnumerator enumerator = info.GetEnumerator();
            while (enumerator.MoveNext())
            {
                SerializationEntry entry = enumerator.Current;
                string valueString = entry.Value as string;
                if (valueString != null)
                {
                    if (GuidConverter.CheckGuidFormat(valueString))
                    {
                        fdtUuid = valueString;
                    }
                    else
                    {
                        humanReadableName = valueString;
                    }
                }
                if (entry.ObjectType == typeof(BusProtocolInfo.PhysicalLayerInfo[]) &&
                    entry.Value != null)
                {
                    physicalLayerInfos = (BusProtocolInfo.PhysicalLayerInfo[])entry.Value;
                }
            }

            return new BusProtocolInfo(fdtUuid, humanReadableName, physicalLayerInfos);
        }

        /// <summary>
        /// Gets the value from the info.
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="obfuscatedField">Name of the obfuscated field.</param>
        /// <param name="normalField">Name of the normal field.</param>
        /// <param name="fieldType">Type of the field.</param>
        /// <returns>The deserialized value.</returns>
        internal static object DeserializeValue(
            SerializationInfo info, 
            string obfuscatedField, 
            string normalField, 
            Type fieldType)
        {
            try
            {
                // The short key is tried first; on a SerializationException the long field name is
                // used, and if that is missing too, the exception propagates.
                return info.GetValue(obfuscatedField, fieldType);
            }
            catch (SerializationException)
            {
                /*Apparently the FDTCont was not obfuscated*/
                return info.GetValue(normalField, fieldType);
            }
            
        }

		/// <summary>
		/// Serializes the bus address.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="busAddress">The bus address.</param>
		private static void SerializeBusAddress(SerializationInfo info, BusAddress busAddress)
		{
			info.AddValue("a", busAddress.BusInformationXml);
			info.AddValue("b", busAddress.BusAddressString);
			info.AddValue("ISUSEDBUSADDR", busAddress.IsActiveBusAddress);
		}

		/// <summary>
		/// Serializes the fdt version.
		/// </summary>
		/// <param name="info">The info.</param>
		/// <param name="fdtVersion">The fdt version.</param>
		private static void SerializeFdtVersion(SerializationInfo info, FDTVersion fdtVersion)
		{
			info.AddValue("a", fdtVersion.Major);
			info.AddValue("b", fdtVersion.Minor);
			info.AddValue("c", fdtVersion.Release);
			info.AddValue("d", fdtVersion.Build);
		}

        /// <summary>
        /// Serializes the bus protocol info.
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="busProtocolInfo">The bus protocol info.</param>
        private static void SerializeBusProtocolInfo(
            SerializationInfo info,
            BusProtocolInfo busProtocolInfo)
        {
            info.AddValue("a", busProtocolInfo.FdtUuid);
            info.AddValue("b", busProtocolInfo.HumanReadableName);
            info.AddValue("c", busProtocolInfo.PhysicalLayerInfos);
        }

        #endregion
        #endregion
    }
}
