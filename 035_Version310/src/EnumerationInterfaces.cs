/// <summary>
/// Untyped and generic enumeration contracts, in which the typed versions hide Current and
/// GetEnumerator with typed members and typed enumerators must also support Release.
/// </summary>
internal interface ITypedEnumerator<T0> : IReleasable, IUntypedEnumerator
{
    new T0 Current { get; }
}

internal interface IUntypedEnumerable
{
    IUntypedEnumerator GetEnumerator();
}

internal interface IReleasable
{
    void Release();
}

internal interface IUntypedEnumerator
{
    bool MoveNext();

    object Current { get; }

    void Reset();
}

internal interface ITypedEnumerable<T0> : IUntypedEnumerable
{
    new ITypedEnumerator<T0> GetEnumerator();
}
