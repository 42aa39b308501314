/*
 * Keeps a list of type registrations and resolves them on demand, either to a supplied instance or
 * to one built by reflection from a registered implementation type. RegisterType entries are
 * created on the first Resolve and cached in the entry, so later resolves return the same object.
 * Constructor arguments come from values given at registration or from resolving the constructor's
 * parameter types in turn. Registering a type again replaces the earlier entry and disposes its
 * instance unless another entry holds it. CreateCopy yields the same registrations with fresh
 * instances, and Dispose releases flagged instances and empties the list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace MelmeNix.Runtime
{
    internal class IocContainer : IDisposable, IIocContainer
    {
        /// <summary>
        /// Holds at most one entry per registered type, because every register call first removes
        /// the earlier entry for that type; lookups scan the list in order.
        /// </summary>
        private readonly List<RegisteredType> _registeredTypes = new List<RegisteredType>();

        public IocContainer()
        {

        }

        #region IIocContainer Members
        /// <summary>
        /// Entries built on demand are copied without their instance, so the copy creates and
        /// disposes its own. RegisterInstance entries keep the same object but have DisposeInstance
        /// forced to false, so only the original container disposes it.
        /// </summary>
        public IIocContainer CreateCopy()
        {
            var newIocContainer = new IocContainer();
            foreach (var element in _registeredTypes)
            {
                RegisteredType regType = new RegisteredType
                {
                    RegisteredTypeSystemData = element.RegisteredTypeSystemData,
                    ImplementatorType = element.ImplementatorType,
                    Instance = element.IsSingleton ? null : element.Instance,
                    RegisterCtorParams = element.RegisterCtorParams,
                    DisposeInstance = element.IsSingleton && element.DisposeInstance,
                    IsSingleton = element.IsSingleton
                };
                newIocContainer._registeredTypes.Add(regType);
            }
            return newIocContainer;
        }

        public bool IsRegistered<T>()
        {
            return IsRegistered(typeof(T));
        }

        public void RegisterInstance(Type type, Object instance, bool disposeInstance)
        {
            if (type == null) throw new ArgumentNullException("type");
            if (instance == null) throw new ArgumentNullException("instance");

            RemoveRegistration(type);

            // IsSingleton stays false here, which tells CreateCopy to share this instance rather
            // than recreate it.
            RegisteredType regType = new RegisteredType
            {
                RegisteredTypeSystemData = type,
                Instance = instance,
                DisposeInstance = disposeInstance
            };
            _registeredTypes.Add(regType);
        }

        public void RegisterInstance<T>(T instance, bool disposeInstance)
        {
            RegisterInstance(typeof(T), instance, disposeInstance);
        }

        public void RegisterType(Type type, Type implementatorType, params object[] registerCtorParams)
        {
            RemoveRegistration(type);

            // These entries are singletons the container always disposes, and their instance is
            // built only on the first Resolve.
            RegisteredType regType = new RegisteredType
            {
                RegisteredTypeSystemData = type,
                ImplementatorType = implementatorType,
                RegisterCtorParams = registerCtorParams,
                Instance = null,
                DisposeInstance = true,
                IsSingleton = true
            };
            _registeredTypes.Add(regType);
        }

        public T Resolve<T>(bool throwExceptionIfNotRegistered = true) where T : class
        {
            object instance = Resolve(typeof(T), throwExceptionIfNotRegistered);
            // The cast throws InvalidCastException if the registered instance is not a T; with
            // throwExceptionIfNotRegistered false, an unregistered T yields null.
            return (T)instance;
        }
        #endregion

        #region IDisposable Members
        public void Dispose()
        {
            foreach (RegisteredType type in _registeredTypes)
            {
                DisposeObjectInstance(type);
            }
            // Instances are disposed in registration order, then the list is cleared so later
            // Resolve calls find nothing registered.
            _registeredTypes.Clear();
        }
        #endregion

        private static void DisposeObjectInstance(RegisteredType type)
        {
            // Only instances that implement IDisposable and are flagged for disposal are disposed,
            // but the reference is cleared in every case.
            if (type.Instance != null && type.Instance is IDisposable && type.DisposeInstance)
            {
                ((IDisposable)type.Instance).Dispose();
            }
            type.Instance = null;
        }

        /// <summary>
        /// A parameterless constructor matches only null or empty arguments. Otherwise the counts
        /// must be equal and each non-null argument must be an instance of its parameter type,
        /// while a null argument matches any parameter; arguments ("a", null) match a (string,
        /// Stream) constructor but not an (int, Stream) one.
        /// </summary>
        private bool ConstructorParametersMatch(ConstructorInfo constructor, Object[] parameters)
        {
            var ctorParams = constructor.GetParameters();
            if (ctorParams.Length == 0)
            {
                if (parameters == null || parameters.Length == 0)
                {
                    return true;
                }
                return false;
            }

            if (parameters == null || parameters.Length == 0)
            {
                return false;
            }

            if (ctorParams.Length != parameters.Length)
            {
                return false;
            }

            for (int i = 0; i < ctorParams.Length; ++i)
            {
                if (parameters[i] != null && !ctorParams[i].ParameterType.IsInstanceOfType(parameters[i]))
                {
                    return false;
                }
            }

            return true;
        }

        private bool IsRegistered(Type type)
        {
            return _registeredTypes.Any(rt => rt.RegisteredTypeSystemData == type);
        }

        private void RemoveRegistration(Type type)
        {
            var oldRegistration = _registeredTypes.FirstOrDefault(rt => rt.RegisteredTypeSystemData == type);
            if (oldRegistration != null)
            {
                _registeredTypes.Remove(oldRegistration);
                // The old instance is disposed only when no remaining entry holds the same object
                // by reference, so an object registered under two types survives replacement of
                // one of them.
                if (!IsImplementatorTypeRegistered(oldRegistration))
                {
                    //Delete the instance of the old registration
                    DisposeObjectInstance(oldRegistration);
                }
            }
        }

        private bool IsImplementatorTypeRegistered(RegisteredType registeredType)
        {
            if (registeredType.Instance == null) return false;
            foreach (var element in _registeredTypes)
            {
                if (element != registeredType && element.Instance == registeredType.Instance)
                {
                    return true;
                }
            }
            return false;
        }

        private object Resolve(Type type, bool throwExceptionIfNotRegistered)
        {
            var rType = _registeredTypes.FirstOrDefault((rt => rt.RegisteredTypeSystemData == type));

            if (rType == null)
            {
                if (throwExceptionIfNotRegistered)
                {
                    throw new InvalidOperationException("Type " + type.FullName + " is not registered. Use TypeLocator class to register types in the Ioc container.");
                }
                return null;
            }

            // A cached or supplied instance is returned as is, so each registration yields the
            // same object on every call.
            if (rType.Instance != null)
            {
                return rType.Instance;
            }

            if (rType.ImplementatorType != null)
            {
                //Create type by using reflection
                var publicCtors = rType.ImplementatorType.GetConstructors();
                // With no registered arguments, a public parameterless constructor wins over all
                // others; if one exists but arguments were registered, selection continues by
                // argument matching below.
                var ctor0 = publicCtors.FirstOrDefault(ci => ci.GetParameters().Length == 0);

                //If constructor with 0 params available, call this ctor.
                if (ctor0 != null)
                {
                    if (rType.RegisterCtorParams == null || rType.RegisterCtorParams.Length == 0)
                    {
                        rType.Instance = ctor0.Invoke(new object[0]);
                        return rType.Instance;
                    }
                }

                if (rType.RegisterCtorParams == null || rType.RegisterCtorParams.Length == 0)
                {
                    //Determine constructors that only contain registered types (not yet instanciated)
                    var allNonRegisteredCtors = publicCtors
                        .Where(ci =>
                        {
                            var parameters = ci.GetParameters();
                            foreach (var parameter in parameters)
                            {
                                if (!IsRegistered(parameter.ParameterType))
                                {
                                    return false;
                                }
                            }
                            return true;
                        }).ToList();

                    //no own candidate found
                    if (!allNonRegisteredCtors.Any())
                    {
                        throw new InvalidOperationException("Type " + rType.RegisteredTypeSystemData.FullName + " cannot be instanciated automatically by the container since no applicable constructor is available. Use explicit constructor invocation of TypeLocator class to register types.");
                    }

                    //Multiple possible ctors found...
                    if (allNonRegisteredCtors.Count() > 1)
                    {
                        throw new InvalidOperationException("Type " + rType.RegisteredTypeSystemData.FullName + " cannot be instanciated automatically by the container since multiple constructors are available. Use explicit constructor invocation of TypeLocator class to register types.");
                    }

                    var ctor = allNonRegisteredCtors.First();
                    List<Object> ctorParams = new List<object>();

                    foreach (var prm in ctor.GetParameters())
                    {
                        // Each parameter's registration is resolved, and created if needed, before
                        // this constructor runs, so dependencies are built depth first.
                        var ctorParam = Resolve(prm.ParameterType, throwExceptionIfNotRegistered);
                        ctorParams.Add(ctorParam);
                    }

                    rType.Instance = ctor.Invoke(ctorParams.ToArray());
                }
                else
                {

                    //constructor with parameters passed explicitely to the registration method available.
                    var ctorFound = publicCtors.Where(ci => ConstructorParametersMatch(ci, rType.RegisterCtorParams));
                    var enumerable = ctorFound as ConstructorInfo[] ?? ctorFound.ToArray();
                    if (!enumerable.Any())
                    {
                        throw new InvalidOperationException("Type " + rType.RegisteredTypeSystemData.FullName + " cannot be instanciated automatically by the container since no applicable constructor is available. Use explicit constructor invocation of TypeLocator class to register types.");
                    }

                    //Multiple possible ctors found...
                    if (enumerable.Count() > 1)
                    {
                        throw new InvalidOperationException("Type " + rType.RegisteredTypeSystemData.FullName + " cannot be instanciated automatically by the container since multiple constructors are available. Use explicit constructor invocation of TypeLocator class to register types.");
                    }

                    rType.Instance = enumerable[0].Invoke(rType.RegisterCtorParams);
                }
            }

            // The result is null here only when the entry has neither an instance nor an
            // implementation type.
            return rType.Instance;
        }

        /// <summary>
        /// One registration holds the key type, a fixed instance or an implementation type with
        /// optional constructor arguments, and flags that control copying and disposal.
        /// </summary>
        private class RegisteredType
        {
            public Type RegisteredTypeSystemData { get; set; }
            public object[] RegisterCtorParams { get; set; }
            public bool IsSingleton { get; set; }
            public Type ImplementatorType { get; set; }
            public object Instance { get; set; }
            public bool DisposeInstance { get; set; }
        }
    }
}
