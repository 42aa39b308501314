/*
 * Carries a data-contract object as an XML string produced by DataContractHelper, plus any known
 * types that KnownTypesAnalyzer reports for it. On the far side, Get deserializes the XML as the
 * recorded ConcreteType with the same known types. The caller receives a new copy, not the
 * original instance.
 */
using System;
using System.Linq;
using System.Runtime.Serialization;
using Fdt.FrameComponent.Utilities;

namespace AppDomainExtension.Carriers.Parameter
{
	[Serializable]
	internal class DataContractParameterCarrier<T> : ParameterCarrier<T>
	{
		private readonly string _xml;
		private readonly Type[] _knownTypes;

		internal DataContractParameterCarrier(T obj)
			: base(obj)
		{
			var knownTypesAnalyzer = new KnownTypesAnalyzer();
			var knownTypeCollection = knownTypesAnalyzer.GetKnownTypes(obj);
			if (knownTypeCollection == null)
			{
				_xml = DataContractHelper.Serialize(obj);
			}
			else
			{
				_knownTypes = knownTypesAnalyzer.GetKnownTypes(obj).ToArray();
				_xml = DataContractHelper.Serialize(obj, _knownTypes);
			}
		}

		protected DataContractParameterCarrier(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			_xml = info.GetString("_xml");
			_knownTypes = (Type[])info.GetValue("_knownTypes", typeof(Type[]));
		}

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("_xml", _xml);
			info.AddValue("_knownTypes", _knownTypes);
		}

		public override T Get()
		{
			// A null _knownTypes means the analyzer returned null at construction. The plain
			// overload then mirrors how the XML was written.
			if (_knownTypes == null)
			{
				return (T)DataContractHelper.Deserialize<object>(ConcreteType, _xml);
			}
			return (T)DataContractHelper.Deserialize<object>(ConcreteType, _knownTypes, _xml);
		}
	}
}
