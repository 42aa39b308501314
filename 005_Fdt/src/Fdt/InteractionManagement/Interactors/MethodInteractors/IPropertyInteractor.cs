using System;

namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    /// <summary>
    /// One property access on a wrapped object, logged, with interface values wrapped in
    /// interactors.
    /// </summary>
    internal interface IPropertyInteractor
    {
        T PropertyGet<T>(string propertyName, Func<T> getter);

        void PropertySet<T>(string propertyName, Action<T> setter, T value);
    }
}
