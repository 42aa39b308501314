using System;
using System.Collections.Concurrent;
using System.Collections.Generic;

/// <summary>
/// Hands out the data member collector of a type, made once per type and kept.
/// </summary>
internal sealed class KnownTypeWalker
{
    private readonly bool includeFields;
    private readonly ConcurrentDictionary<Type, DataMemberCollector> collectors = new ConcurrentDictionary<Type, DataMemberCollector>();

    public KnownTypeWalker(bool includeFields)
    {
        this.includeFields = includeFields;
    }

    public DataMemberCollector GetDataMembersAnalyzer(Type type)
    {
        return collectors.GetOrAdd(type, t => new DataMemberCollector(t, includeFields));
    }
}

/// <summary>
/// Finds the run time types in an object graph that a data contract serializer must know.
/// </summary>
public interface IKnownTypesAnalyzer
{
    IReadOnlyCollection<Type> GetKnownTypes<T>(T graph);
}
