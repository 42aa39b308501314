/*
 * Enumerable module proxy collection, indexed by module id or by position; Count is a method, not
 * a property.
 */
using System.Collections;

namespace MelmeNix.Runtime
{
    public interface IModuleProxyList : IEnumerable
    {
        IModuleProxy this[string moduleId] { get; }
        IModuleProxy this[int index] { get; }
        int Count();
    }
}
