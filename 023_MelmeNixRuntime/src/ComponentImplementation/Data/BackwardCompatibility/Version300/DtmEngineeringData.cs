using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;

using Fdt.Dtm;
using Fdt.Dtm.Network;
using Fdt.FrameComponent.Utilities;

using MelmeNix.Runtime.ComponentImplementation.Data.BackwardCompatibility.TypeBinders;
using MelmeNix.Runtime.ComponentImplementation.Data.BackwardCompatibility.TypeBinders.ObfuscationTypeBinders;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;


namespace MelmeNix.Runtime.ComponentImplementation.Data.BackwardCompatibility.Version300
{
	internal sealed class DtmEngineeringData : EngineeringDataBase
	{
		private string _dtmId;
		private string _xmlParameterTag;
		private BusAddress[] _deviceBusAddress;
		private DtmCategory _type;
		private FDTVersion _fdtVersion;
		private TypeInfoProvider _deviceTypeInfo;


		public DtmEngineeringData()
		{
			this.AddressInfoList = new List<AddressInfo>();
		}


		public string DtmId
		{
			get
			{
				return _dtmId;
			}
			set
			{
				if (this._dtmId != value)
				{
					this._dtmId = value;
					OnDataChanged("ID");
				}
			}
		}

		public string XmlParameterTag
		{
			get
			{
				return _xmlParameterTag;
			}
			set
			{
				if (this._xmlParameterTag != value)
				{
					this._xmlParameterTag = value;
					OnDataChanged("XmlParameterTag");
				}
			}
		}

		public BusAddress[] DeviceBusAddress
		{
			get
			{
				return _deviceBusAddress;
			}
			set
			{
				this._deviceBusAddress = value;
				OnDataChanged("DeviceBusAddress");
			}
		}

		public List<AddressInfo> AddressInfoList { get; set; }

		public DtmCategory Type
		{
			get
			{
				return _type;
			}
			set
			{
				if (this._type != value)
				{
					this._type = value;
					OnDataChanged("Type");
				}
			}
		}

		public FDTVersion FdtVersion
		{
			get
			{
				return _fdtVersion;
			}
			set
			{
				if (this._fdtVersion != value)
				{
					this._fdtVersion = value;
					OnDataChanged("FdtVersion");
				}
			}
		}

		public TypeInfoProvider DeviceTypeInfo
		{
			get
			{
				return _deviceTypeInfo;
			}
			set
			{
				if (!ReferenceEquals(this._deviceTypeInfo, value))
				{
					this._deviceTypeInfo = value;

					if (this._deviceTypeInfo != null)
					{
						Type = this._deviceTypeInfo.DtmType;
						FdtVersion = this._deviceTypeInfo.SupportedFdtVersion;
					}

					OnDataChanged("DeviceTypeInfo");
				}
			}
		}


		protected override void Serialize(IFormatter formatter, Stream stream)
		{
			formatter.Serialize(stream, 5);                                             // version
			formatter.Serialize(stream, DtmId);                                         // id
			formatter.Serialize(stream, XmlParameterTag);                               // tag
			formatter.Serialize(stream, Type);                                          // type

			// device address array serialized
			SurrogateSelector surrogateSelector = new SurrogateSelector();
			var surrogate = new ObfuscationDeserializationHelper();
			surrogateSelector.AddSurrogate(typeof(BusAddress), formatter.Context, surrogate);

			ISurrogateSelector oldSurrogateSelector = formatter.SurrogateSelector;
			formatter.SurrogateSelector = surrogateSelector;
			formatter.Serialize(stream, this.DeviceBusAddress);                          // device address array
			formatter.SurrogateSelector = oldSurrogateSelector;

			// address info list serialized
			int listCount = AddressInfoList == null ? 0 : AddressInfoList.Count;
			formatter.Serialize(stream, listCount);
			if (listCount > 0)
			{
				// serialize each list member in its own chunk

				foreach (AddressInfo info in AddressInfoList)
				{
					SerializeAddressInfo(formatter, stream, info);
				}
			}

			surrogateSelector.AddSurrogate(typeof(FDTVersion), formatter.Context, surrogate);
			oldSurrogateSelector = formatter.SurrogateSelector;
			formatter.Serialize(stream, FdtVersion);
			formatter.SurrogateSelector = oldSurrogateSelector;
			this.DeviceTypeInfo.Serialize(formatter, stream);
		}

		protected override void Deserialize(IFormatter formatter, Stream stream)
		{
			var version = (int)formatter.Deserialize(stream);

			if (version > 5)
			{
				string message = string.Format(System.Globalization.CultureInfo.InvariantCulture, DataLayerMessagesResources.WrongDTMEngineeringVersion, 2, version);
				throw new EngineeringDataReadException(null, message);
			}

			DtmId = (string)formatter.Deserialize(stream);                                 // id
			XmlParameterTag = (string)formatter.Deserialize(stream);                       // tag
			Type = (DtmCategory)formatter.Deserialize(stream);                             // type

			// device address array

			formatter.Binder = null;

			/* BUG 3-2012:  The call (formatter.Deserialize(stream) as BusAddress[]); only work with Fdt2 and not with Fdt1.2,
            * because the Fdt1.2 datafiles do have the following reference to the FdtInterfaces:
            *  <BusAddressInfo href=\"#ID17\" />\n
            * instead of the Fdt2 plain version
            *  <BusAddressInfo xmlns=\"http://fdt.datatypes\">\n";
            * Therefore the deserialization will directly return null.
            * The surrogate selector was instructed to intercept calls and directly return a
            * hard-coded result.
            * The surrogat uses an obfuscation deserialization that will not instantiate the actual field "DeviceBusAddress",
            * which was default initialized and won't be reset by the obfuscation helper and result in an empty array.
            * 4/2012: Changed to suport generic access regardless of the fdt version */

			// Special case for surrogate, fdt1.2 need to know to not instantiate the actual fields, since otherwise problems when setting the fields readonly
			SurrogateSelector surrogateSelector = new SurrogateSelector();
			var surrogate = new ObfuscationDeserializationHelper();
			surrogateSelector.AddSurrogate(typeof(BusAddress), formatter.Context, surrogate);

			// save the current selector while exchanging it by the custom selector
			ISurrogateSelector oldSurrogateSelector = formatter.SurrogateSelector;
			formatter.SurrogateSelector = surrogateSelector;

			// use a custom type mapper to enforce proper mapping of typenames
			formatter.Binder = new TypeSerializationBinder();

			DeviceBusAddress = (BusAddress[])formatter.Deserialize(stream);
			formatter.Binder = new RuntimeFrameVersionIndepenentDeserializationBinder(); // restore default mapping

			// address info list
			var count = version >= 5 ? (int)formatter.Deserialize(stream) : 0;         // since version 5

			AddressInfoList = new List<AddressInfo>(count);
			for (int i = 0; i < count; i++)
			{
				AddressInfo info = DeserializeAddressInfo(formatter, stream);
				AddressInfoList.Add(info);
			}

			formatter.SurrogateSelector = oldSurrogateSelector; // restore previous selector
			surrogateSelector.AddSurrogate(typeof(FDTVersion), formatter.Context, new ObfuscationDeserializationHelper());
			oldSurrogateSelector = formatter.SurrogateSelector;
			formatter.SurrogateSelector = surrogateSelector;

			formatter.Binder = new TypeSerializationBinder();
			FdtVersion = version >= 4 ? (FDTVersion)formatter.Deserialize(stream) : FDTVersion.FdtVersion12;  // fdt version, since version 4 (FDT 1.2 before)
			formatter.Binder = new RuntimeFrameVersionIndepenentDeserializationBinder();// restore default mapping

			formatter.SurrogateSelector = oldSurrogateSelector;

			this.DeviceTypeInfo = TypeInfoProvider.Create(FdtVersion, formatter, stream);
		}


		private static void SerializeAddressInfo(IFormatter formatter, Stream stream, AddressInfo addressInfo)
		{
			var knownTypesAnalyzer = new KnownTypesAnalyzer();
			var knownTypes = knownTypesAnalyzer.GetKnownTypes(addressInfo);

			formatter.Serialize(stream, knownTypes);

			var ser = new DataContractSerializer(addressInfo.GetType(), knownTypes);

			using (var dcStream = new MemoryStream())
			{
				ser.WriteObject(dcStream, addressInfo);
				formatter.Serialize(stream, dcStream.ToArray());
			}
		}

		private static AddressInfo DeserializeAddressInfo(IFormatter formatter, Stream stream)
		{
			var knownTypes = (IEnumerable<Type>)formatter.Deserialize(stream);

			var buffer = (byte[])formatter.Deserialize(stream);

			using (var dcStream = new MemoryStream(buffer))
			{

				var ser = new DataContractSerializer(typeof(AddressInfo), knownTypes);
				var info = (AddressInfo)ser.ReadObject(dcStream);
				return info;
			}
		}


		internal sealed class TypeSerializationBinder : TypeBinderBase
		{
			protected override Type BindToTypeUnsafe(string assemblyName, string typeName)
			{
				return System.Type.GetType(typeName);
			}
		}
	}
}
