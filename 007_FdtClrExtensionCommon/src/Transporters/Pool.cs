/*
 * Hands out instances from a stack of released ones under a lock, calling the factory only when
 * the stack is empty, so the most recently released instance is reused first. Dispose disposes
 * only instances currently in the stack; instances still handed out are left alone.
 */
using System;
using System.Collections.Generic;

namespace Fdt.ClrExtension.Common.Transporters
{
  /// <summary>
  /// Keeps released instances (wait handles) for reuse; an instance is created only when none is
  /// free.
  /// </summary>
  internal sealed class Pool<T> : IDisposable where T : class
  {
    private readonly Func<T> _createInstance;
    private readonly Stack<T> _freeInstances;

    public Pool(Func<T> createInstance)
    {
      _createInstance = createInstance;
      _freeInstances = new Stack<T>();
    }

    public T GetInstance()
    {
      lock (_freeInstances)
      {
        if (_freeInstances.Count > 0)
        {
          return _freeInstances.Pop();
        }
      }

      // The factory runs outside the lock, so concurrent callers may each create a new instance.
      return _createInstance();
    }

    public void ReleaseInstance(T instance)
    {
      lock (_freeInstances)
      {
        // A repeated release of the same instance is not checked and stores it twice.
        _freeInstances.Push(instance);
      }
    }

    public void Dispose()
    {
      lock (_freeInstances)
      {
        foreach (var instance in _freeInstances)
        {
          var disposable = instance as IDisposable;
          if (disposable != null)
          {
            disposable.Dispose();
          }
        }
        _freeInstances.Clear();
      }
    }
  }
}
