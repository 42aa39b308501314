using System;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;

// ReSharper disable once CheckNamespace
namespace Fdt.FrameComponent.Utilities {
	/// <summary>
	/// 자동으로 형식에 맞게 DataContractSerializer를 통해 XML 형식으로 직렬화를 처리하는 도구입니다.
	/// </summary>
	public static class DataContractHelper {
		/// <summary>
		/// Data Contract 특성이 적용된 클래스 타입을 XML 형식으로 변환합니다. 
		/// 알려진 타입 클래스는 지정되어 있지 않습니다. 
		/// 알려진 타입 클래스를 상속받고, 해당 타입이 있을 것으로 예상되는 경우
		/// <see cref="Serialize(object, Type[])"/> 메서드를 호출해야 합니다.
		/// </summary>
		/// <param name="obj">직렬화를 수행할 객체</param>
		/// <returns>XML 문자열</returns>
		public static string Serialize(object obj) {
			StringBuilder sb = new StringBuilder();
			Type objType = obj.GetType();
			// The serializer is built from the runtime type, not a declared one, so the root
			// element name comes from the actual class. Derived types met deeper in the graph
			// still fail unless passed as known types.
			DataContractSerializer ser = new DataContractSerializer(objType);
			using (StringWriter sw = new StringWriter(sb, CultureInfo.InvariantCulture)) {
				using (XmlWriter xw = XmlWriter.Create(sw)) {
					// XmlWriter.Create does not return null here. The using blocks must close
					// before sb is read, because the writer flushes its buffered output only on
					// dispose.
					if (xw != null) {
						ser.WriteObject(xw, obj);
					}
				}
			}
			// Only after both writers are disposed does sb hold the complete document.
			return sb.ToString();
		}

		/// <summary>
		/// 클래스 내부에 인터페이스 등으로 가려져 있으나 실제로는 특정 타입이 할당된 경우 사용합니다. 
		/// 가령 BaseClass에 IList&lt;IJob&gt; list1 이 선언되어 있을 때 실제 list1 에 BaseClass2 클래스가 할당되어 있는 경우, 
		/// BaseClass2 클래스를 IJob의 알려진 타입으로 지정할 수 있습니다. 
		/// 이 메서드를 사용하지 않는다면 List{IJob} 형태로 해석하기 때문에 List{IJob} 을 알려진 타입으로 지정하고, 
		/// IJob 인터페이스를 상속받는 클래스 타입은 모두 BaseClass2 이므로 알려진 타입을 List{BaseClass2}로 지정해야 합니다.
		/// 이 메서드를 사용하면 "List{BaseClass2}" 형식의 Type[]을 이 메서드에 지정해주면 됩니다.
		/// </summary>
		/// <param name="obj">직렬화를 수행할 객체</param>
		/// <param name="knownTypes">알려진 타입</param>
		/// <returns>직렬화된 XML 문자열</returns>
		public static string Serialize(object obj, Type[] knownTypes) {
			StringBuilder sb = new StringBuilder();
			Type objType = obj.GetType();
			// knownTypes adds to the types found from objType. The Deserialize call that reads
			// this text must be given the same list, or ReadObject rejects the derived elements.
			DataContractSerializer ser = new DataContractSerializer(objType, knownTypes);
			using (StringWriter sw = new StringWriter(sb, CultureInfo.InvariantCulture)) {
				using (XmlWriter xw = XmlWriter.Create(sw)) {
					if (xw != null) {
						ser.WriteObject(xw, obj);
					}
				}
			}
			return sb.ToString();
		}

		/// <summary>
		/// XML 데이터를 특정 타입 T 로 역직렬화 합니다.
		/// </summary>
		/// <typeparam name="T">특정 타입</typeparam>
		/// <param name="xml">직렬화된 XML 문자열</param>
		/// <returns>역직렬화된 객체</returns>
		public static T Deserialize<T>(string xml) where T : class {
			Type t = typeof(T);
			T resultObject;
			using (StringReader sr = new StringReader(xml)) {
				using (XmlReader xr = XmlReader.Create(sr)) {
					// Only typeof(T) and its statically reachable types are known, so XML written
					// with extra known types fails to read here.
					DataContractSerializer ser = new DataContractSerializer(t);
					resultObject = (T)ser.ReadObject(xr);
				}
			}
			return resultObject;
		}

		/// <summary>
		/// XML 데이터를 특정 타입 T 로 역직렬화 합니다.
		/// </summary>
		/// <typeparam name="T">특정 타입</typeparam>
		/// <param name="type">문자열에 대한 타입</param>
		/// <param name="xml">직렬화된 XML 문자열</param>
		/// <returns>역직렬화된 객체</returns>
		public static T Deserialize<T>(Type type, string xml) where T : class {
			T resultObject;
			using (StringReader sr = new StringReader(xml)) {
				using (XmlReader xr = XmlReader.Create(sr)) {
					// type decides what is read, and T only decides the cast. If the result is not
					// a T, the cast throws InvalidCastException.
					DataContractSerializer ser = new DataContractSerializer(type);
					resultObject = (T)ser.ReadObject(xr);
				}
			}
			return resultObject;
		}

		/// <summary>
		/// Use this overload for XML written by Serialize(object, Type[]), passing the same
		/// knownTypes list.
		/// </summary>
		public static T Deserialize<T>(Type type, Type[] knownTypes, string xml) where T : class {
			T resultObject;
			using (StringReader sr = new StringReader(xml)) {
				using (XmlReader xr = XmlReader.Create(sr)) {
					DataContractSerializer ser = new DataContractSerializer(type, knownTypes);
					resultObject = (T)ser.ReadObject(xr);
				}
			}
			return resultObject;
		}
	}
}
