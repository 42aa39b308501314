/*
 * Bundles what runtime components share: inherited logging, an IoC container, frame settings and
 * the current user. The container registers instances or types, resolves them, and can produce a
 * copy of itself.
 */
using System;
using MelmeNix.Runtime;

namespace MelmeNix.Runtime
{
  public interface IBaseAspects : ILoggingAspectProvider
  {
    IIocContainer IocContainer { get; }
    IRuntimeFrameSettings Settings { get; }
    UserInformation UserInformation { get; }
  }

  public interface IIocContainer : IDisposable
  {
    IIocContainer CreateCopy();
    bool IsRegistered<T>();
    void RegisterInstance(Type interfaceType, object instance, bool disposeWithContainer);
    /// <summary>
    /// In this generic overload disposeWithContainer defaults to false, while the Type-based
    /// overload requires the argument.
    /// </summary>
    void RegisterInstance<T>(T instance, bool disposeWithContainer = false);
    void RegisterType(Type interfaceType, Type implType, params object[] constructorArguments);

    /// <summary>
    /// With resolveSingleton false, a failed resolve returns null instead of throwing.
    /// </summary>
    T Resolve<T>(bool resolveSingleton = true) where T : class;
  }
}
