/*
 * Pairs a member's declared type with a delegate that reads that member's value from a given
 * instance; the constructor rejects null for either one.
 */
using System;

internal sealed class MemberAccessor
{
    private readonly Func<object, object> _getInstanceValue;

    private readonly Type _memberType;

    public MemberAccessor(Type memberType, Func<object, object> memberGetter)
    {
        _memberType = memberType ?? throw new ArgumentNullException(nameof(memberType));
        _getInstanceValue = memberGetter ?? throw new ArgumentNullException(nameof(memberGetter));
    }

    public Type GetMemberType()
    {
        return _memberType;
    }

    /// <summary>
    /// Runs the stored delegate on the instance, so any exception it throws reaches the caller.
    /// </summary>
    public object GetValue(object instance)
    {
        return _getInstanceValue(instance);
    }
}
