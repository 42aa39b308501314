/// <summary>
/// Extends IResumableEnumerable with a GetEnumerator returning an ITypedEnumerator of T.
/// </summary>
internal interface ITypedEnumerable<T> : IResumableEnumerable
{
    ITypedEnumerator<T> GetEnumerator();
}
