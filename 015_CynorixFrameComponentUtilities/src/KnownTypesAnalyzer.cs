using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;

// ReSharper disable once CheckNamespace
namespace Fdt.FrameComponent.Utilities {
	/// <summary>
	/// 실제 타입을 찾아 리턴해 주는 역할을 합니다.
	/// </summary>
	public class KnownTypesAnalyzer {
		private readonly List<Type> _knownTypes;
		private readonly HashSet<object> _visited;

		public KnownTypesAnalyzer() {
			_knownTypes = new List<Type>();
			_visited = new HashSet<object>(new ReferenceComparer());
		}

		private sealed class ReferenceComparer : IEqualityComparer<object> {
			bool IEqualityComparer<object>.Equals(object x, object y) { return ReferenceEquals(x, y); }
			public int GetHashCode(object obj) { return RuntimeHelpers.GetHashCode(obj); }
		}

		/// <summary>
		/// 여러 객체에서 재귀적으로 호출하면서 타입 갯수를 분석합니다. 
		/// 만약 실제 타임과 선언된 타입이 다르다면 알려진 타입에 포함시킵니다.
		/// 예를 들어, 선언은 List{IElement}. 하지만 실제 타입은 List{Person}인 경우, Person 타입도 알려진 타입에 넣습니다.
		/// 제네릭 타입 선언에 대한 지원은 다음 이슈에 대한 해결책입니다. 
		/// https://connect.microsoft.com/VisualStudio/feedback/details/387194/known-types-dont-apply-for-generics-parameter
		/// </summary>
		/// <param name="objectToBeSerialized">직렬화를 수행할 객체</param>
		/// <returns>실제 타입 목록</returns>
		public ReadOnlyCollection<Type> GetKnownTypes(object objectToBeSerialized) {
			_knownTypes.Clear();
			_visited.Clear();
			// The root is passed as its own declared type, so the root type itself is added only
			// through the generic or member passes.
			InnerGetKnownTypes(objectToBeSerialized, objectToBeSerialized.GetType());
			if (_knownTypes.Count > 0) {
				// The view wraps the shared list, so the next GetKnownTypes call clears and
				// refills what was returned earlier.
				return _knownTypes.AsReadOnly();
			}
			// An empty result is returned as null, not as an empty collection, so callers must
			// check for null.
			return null;
		}

		/// <summary>
		/// 재귀 호출을 수행하며 타입 갯수를 분석합니다.
		/// </summary>
		/// <param name="objectToBeSerialized">직렬화를 수행할 객체</param>
		/// <param name="declaredType">선언 타입</param>
		private void InnerGetKnownTypes(object objectToBeSerialized, Type declaredType) {
			var objType = objectToBeSerialized.GetType();
			// A runtime type that differs from the declared type is what the serializer cannot
			// find by itself. It is added only if it carries DataContract, as AddKnownType checks.
			if (objType != declaredType) {
				AddKnownType(objType);
			}
			if (!_visited.Add(objectToBeSerialized)) {
				return;
			}

			// 선언 타입이 IEnumerable 계열인 경우 각 아이템별로 타입 갯수 분석 
			if (objectToBeSerialized is IEnumerable enumerable) {
				GetKnownTypesForEnumeration(enumerable);
			}

			// Dictionary{TKey, TValue} 같은 제네릭 타입에 대한 지원 처리
			GetGenericTypes(objType);

			// 객체의 멤버 변수에서 DataContract / DataMember 속성이 사용된 경우 타입 분석
			GetDataMemberTypes(objectToBeSerialized);
		}

		/// <summary>
		/// 객체의 멤버 변수에서 DataContract / DataMember 속성이 사용된 경우 타입 분석을 수행합니다.
		/// </summary>
		/// <param name="objectToBeSerialized">직렬화를 수행할 객체</param>
		private void GetDataMemberTypes(object objectToBeSerialized) {
			// 객체의 모든 프로퍼티 분석 -> 겟터에 대해서만 처리.
			var properties = objectToBeSerialized.GetType().GetProperties();
			foreach (var property in properties) {
				var attrmembers = property.GetCustomAttributes(typeof(DataMemberAttribute), true);

				// 프로퍼티 타입에 DataContract 속성이 적용되어 있는지 확인합니다.
				var isDataContractType = Attribute.IsDefined(property.PropertyType, typeof(DataContractAttribute), true);

				// 1. 프로퍼티의 타입인자가 타입이고 그 타입이 DataContract 속성이 적용된 경우 처리
				var hasDataContractTypeArgument = RecursiveHasDataContractTypeArgument(property.PropertyType);

				if (attrmembers.Length > 0 || isDataContractType || hasDataContractTypeArgument) {
					var getmethod = property.GetGetMethod();
					// Indexers and static properties are skipped, since invoking them would need
					// arguments or has no instance value. A property without a public getter
					// returns null here and is skipped as well.
					if (getmethod == null || getmethod.IsStatic || getmethod.GetParameters().Length > 0) {
						continue;
					}
					try {
						// Exceptions from a getter are swallowed, so one failing property does not
						// stop the analysis of the rest.
						var propertyValue = getmethod.Invoke(objectToBeSerialized, null);
						if (propertyValue != null) {
							// Objects already visited are not walked again, so a graph in which
							// objects point back to each other ends.
							InnerGetKnownTypes(propertyValue, property.PropertyType);
						}
					} catch (Exception) {
					}
				}
			}
		}

		/// <summary>
		/// 프로퍼티의 타입인자가 타입이고, 그 타입이 DataContract 속성이 적용된 경우 처리합니다.
		/// ex) Dictionary{String, MyClassType} -> MyClassType은 DataContract 적용 객체
		/// </summary>
		/// <param name="propertyType">프로퍼티 타입</param>
		/// <returns>DataContract 타입 존재 여부</returns>
		private static bool RecursiveHasDataContractTypeArgument(Type propertyType) {
			if (!propertyType.IsGenericType) {
				return false;
			}
			var genericArguments = propertyType.GetGenericArguments();
			foreach (var g in genericArguments) {
				if (g.GetCustomAttributes(typeof(DataContractAttribute), true).Length > 0) {
					return true;
				}
				// 중첩된 제네릭 타입 인자도 검사
				if (RecursiveHasDataContractTypeArgument(g)) {
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// 제네릭 타입에 대한 지원 처리
		/// </summary>
		/// <param name="type">타입</param>
		private void GetGenericTypes(Type type) {
			if (type.IsGenericType) {
				AddKnownType(type);
				var genericArguments = type.GetGenericArguments();
				foreach (var g in genericArguments) {
					AddKnownType(g);
					if (g.IsGenericType) {
						GetGenericTypes(g);
					}
				}
			}
		}

		/// <summary>
		/// IEnumerable 계열인 경우 각 아이템별로 타입 갯수를 분석합니다.
		/// </summary>
		/// <param name="enumerable">IEnumerable 계열</param>
		private void GetKnownTypesForEnumeration(IEnumerable enumerable) {
			var type = enumerable.GetType();
			// 문자열, 값 형식 또는 봉인된 형식의 배열은 해석하지 않음
			var analyzeInState4Len = false;
			// A string enumerates chars, and arrays of value or sealed types cannot hold derived
			// items, so walking their elements adds nothing.
			if (type == typeof(string)) {
				analyzeInState4Len = true;
			} else if (!type.IsGenericType && type.HasElementType) {
				var elementType = type.GetElementType();
				if (elementType != null) {
					if (elementType.IsValueType || elementType.IsSealed) {
						analyzeInState4Len = true;
					}
				}
			}

			if (analyzeInState4Len) {
				return;
			}

			foreach (var obj in enumerable) {
				if (obj == null) {
					continue;
				}
				var objType = obj.GetType();
				AddKnownType(objType);
				// Each item is analyzed against object, so its own type is checked again there and
				// its members are searched for further types.
				InnerGetKnownTypes(obj, typeof(object));
			}
		}

		/// <summary>
		/// Types without DataContract are never added, including List&lt;T&gt; and Dictionary
		/// instances found by GetGenericTypes.
		/// </summary>
		private void AddKnownType(Type type) {
			if (_knownTypes.Contains(type)) {
				return;
			}
			//  DataContract 속성이 적용된 경우에만 알려진 타입에 추가 처리
			if (Attribute.IsDefined(type, typeof(DataContractAttribute))) {
				_knownTypes.Add(type);
			}
		}
	}
}
