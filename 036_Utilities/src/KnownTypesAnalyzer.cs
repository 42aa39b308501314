using MelmeNix.Runtime.Utilities;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;

/// <summary>
/// Analyzes an object graph to deduce the collection of runtime <see cref="Type"/>s 
/// stored in the graph.
/// </summary>
internal sealed class KnownTypesAnalyzer : IKnownTypesAnalyzer
{
    /// <summary>
    /// Types treated as leaves: string and the string collections never contribute runtime
    /// data-contract types.
    /// </summary>
    private static readonly HashSet<Type> SpecialCollectionTypes = InitializeSpecialCollectionTypes();

    private readonly KnownTypeWalker memberAnalyzer;

    public static bool IsLeafType(Type type)
    {
        // A null type counts as a leaf, which lets a non-generic enumerable with no element type
        // stop without walking its items.
        if (type == null)
        {
            return true;
        }

        if (type.IsValueType || type.IsEnum)
        {
            return true;
        }

        return SpecialCollectionTypes.Contains(type);
    }

    private static HashSet<Type> InitializeSpecialCollectionTypes()
    {
        return new HashSet<Type>()
        {
            typeof(string),
            typeof(List<string>),
            typeof(ReadOnlyCollection<string>),
            typeof(string[])
        };
    }

    /// <param name="includeFields">If true, analyzes also the fields of classes associated to <see cref="Type"/>s</param>
    public KnownTypesAnalyzer(bool includeFields)
    {
        memberAnalyzer = new KnownTypeWalker(includeFields);
    }

    /// <summary>
    /// Gets the collection of runtime known types found in the object graph.
    /// </summary>
    /// <typeparam name="T">The type of the object graph which must be analyzed.</typeparam>
    /// <param name="graph">The object graph which must be analyzed.</param>
    /// <returns>The collection of runtime known types found in the object graph.</returns>
    public IReadOnlyCollection<Type> GetKnownTypes<T>(T graph)
    {
        HashSet<Type> knownTypes = new HashSet<Type>();
        AnalyzeObjectGraph(graph, typeof(T), knownTypes, new HashSet<object>(new ReferenceComparer()));
        // Callers get null, not an empty collection, when no runtime types were found.
        return knownTypes.Count > 0 ? knownTypes.ToArray() : null;
    }

    /// <summary>
    /// Precondition: graph is not null, because graph.GetType() is called; every caller skips null
    /// values first.
    /// </summary>
    private void AnalyzeObjectGraph(object graph, Type nodeType, ICollection<Type> knownTypes, HashSet<object> visited)
    {
        // We don't analyze datamembers of special collection types
        if (IsLeafType(nodeType))
        {
            return;
        }

        // If we found a runtime type, it must be added to knownTypes,
        // and we must also analyze DataMembers of this runtime type.
        Type runtimeType = graph.GetType();
        // Only a runtime type differing from the declared type needs announcing; e.g. a Base
        // member holding a Derived adds Derived.
        if (runtimeType != nodeType)
        {
            AddKnownType(runtimeType, knownTypes);
        }

        // An object already walked is not walked again, so a graph with a reference cycle ends.
        if (!visited.Add(graph))
        {
            return;
        }

        // Analysis of child objects
        // Note that: 
        //        graph as ICollection != null doesn't mean we can ignore DataMembers,
        //        because a ICollection is able to be decorated by DataMember attributed fields.
        bool success = AnalyzeDictionaryKnownTypes(graph as IDictionary, knownTypes, visited);
        if (!success)
        {
            success = AnalyzeEnumerableKnownTypes(graph as IEnumerable, knownTypes, visited);
        }

        // The DataMembers of the runtime type can differ from those of nodeType,
        // so DataMembers must always be analyzed.
        AnalyzeDataMemberKnownTypes(graph, knownTypes, visited);
    }

    private void AnalyzeDataMemberKnownTypes(object graph, ICollection<Type> knownTypes, HashSet<object> visited)
    {
        var manager = memberAnalyzer.GetDataMembersAnalyzer(graph.GetType());
        IReadOnlyCollection<MemberAccessor> members = manager.GetMembers();
        foreach (MemberAccessor accessor in members)
        {
            // This dataMember probably exists but it might be null in the current instance.
            object instanceMemberValue = accessor.GetValue(graph);
            if (instanceMemberValue == null)
            {
                continue;
            }

            AnalyzeObjectGraph(instanceMemberValue, accessor.GetMemberType(), knownTypes, visited);
        }
    }

    private bool AnalyzeDictionaryKnownTypes(IDictionary dictionary, ICollection<Type> knownTypes, HashSet<object> visited)
    {
        if (dictionary == null)
        {
            return false;
        }

        Type dictValueType = dictionary.GetType();

        // A non-generic dictionary has no declared value type, so its values go through the
        // enumerable path.
        if (!dictValueType.IsGenericType)
        {
            AnalyzeEnumerableKnownTypes(dictionary.Values, knownTypes, visited);
            return true;
        }
        
        Type[] genericArgs = dictValueType.GetGenericArguments();
        // Generic dictionaries without exactly two type arguments are reported as handled without
        // walking their values.
        if (genericArgs.Length != 2)
        {
            return true;
        }

        Type valueType = genericArgs[1];
        foreach (object instance in dictionary.Values)
        {
            if (instance == null)
            {
                continue;
            }
            AnalyzeObjectGraph(instance, valueType, knownTypes, visited);
        }

        return true;
    }

    private bool AnalyzeEnumerableKnownTypes(IEnumerable enumerable, ICollection<Type> knownTypes, HashSet<object> visited)
    {
        
        if (enumerable == null)
        {
            return false;
        }

        Type elementType = null;
        Type enumerableType = enumerable.GetType();
        if (enumerableType.IsGenericType)
        {
            Type[] genericArgs = enumerableType.GetGenericArguments();
            // Types with more than one generic argument have no single element type, so their
            // items are not walked.
            if (genericArgs.Length > 1)
            {
                return true;
            }

            elementType = genericArgs[0];
        }
        else if (enumerableType.HasElementType)
        {
            elementType = enumerableType.GetElementType();
        }

        // With no element type found (null), the enumerable counts as a leaf and its items are not
        // walked.
        if (IsLeafType(elementType))
        {
            return true;
        }

        foreach (object instance in enumerable)
        {
            if (instance == null)
            {
                continue;
            }
            AnalyzeObjectGraph(instance, elementType, knownTypes, visited);
        }

        return true;
    }

    private sealed class ReferenceComparer : IEqualityComparer<object>
    {
        bool IEqualityComparer<object>.Equals(object x, object y) { return ReferenceEquals(x, y); }
        public int GetHashCode(object obj) { return RuntimeHelpers.GetHashCode(obj); }
    }

    private void AddKnownType(Type typeCandidate, ICollection<Type> knownTypes)
    {
        // Only types marked with DataContractAttribute are recorded; the Contains check also makes
        // repeat finds no-ops.
        if (knownTypes.Contains(typeCandidate) == false && 
            Attribute.IsDefined(typeCandidate, typeof(DataContractAttribute)))
        {
            knownTypes.Add(typeCandidate);
        }
    }
}
