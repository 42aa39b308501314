/*
 * Keeps a table that maps object references to managed entries, which are either local objects
 * exposed to the other side or proxies for objects living there, and runs incoming calls against
 * those entries by reflection. An incoming call enters through IGenericInvocation.InvokeMethod,
 * which finds the target under _managedObjectsLock and turns parameter carriers back into values
 * or proxies. It then branches on the method type to the synchronous, property, event, async or
 * delegate handlers, which wrap results into carriers again. Targets that are proxies owned by
 * another table are forwarded to that table through IPassThroughInvoker. Async calls are tracked
 * in three Guid-keyed dictionaries under a separate lock. A foreground thread started in the
 * constructor drops dead proxies every second, and only Dispose stops it.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using Fdt.ClrExtension.Common.Exceptions;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.Messages.PassThroughInvocation;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.PassThroughInvocation;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies;
using Control = System.Windows.Forms.Control;
using Size = System.Drawing.Size;

namespace Fdt.ClrExtension.Common.ObjectManagement
{
  /// <summary>
  /// Acts both as the local side of the channel (IGenericInvocation, handed out through
  /// LocalInvocation) and as a pass-through invoker for other tables whose proxies point into it.
  /// </summary>
  internal class ManagedObjectTable : IGenericInvocation, IManagedObjectTable, IDisposable, IPassThroughInvoker
  {
    #region ctor (1)

    /// <summary>
    /// remoteInvocation is the channel to the other side; it is used to build proxies, connect
    /// events, begin async interceptors, forward pass-through calls and dispose remote objects.
    /// </summary>
    public ManagedObjectTable(IGenericInvocation remoteInvocation)
    {
      // Keeps only the first eight characters of the "D" formatted Guid, that is its first
      // hyphen-free group.
      _id = GetShortId(Guid.NewGuid());

      string text = string.Format(CultureInfo.InvariantCulture,
        "New instance created in {0} CLR{1} with type defined in {2}.", AppDomain.CurrentDomain.FriendlyName, Environment.Version.Major, GetType().Assembly.GetName().Name);
      TraceMot(text);
      _remoteInvocation = remoteInvocation;

      // Lookups go through ObjectReferenceEqualityComparer, so two distinct ObjectReference
      // instances naming the same object find the same entry.
      _managedObjects = new Dictionary<ObjectReference, ManagedObject>(new ObjectReferenceEqualityComparer());
      _keepAliveObjects = new List<object>();
      _managedObjectsLock = new object();
      _gcOrdinator = new GcOrdinator();
      _outgoingAsyncCalls = new Dictionary<Guid, AsyncResultRemoteProxy>();
      _incomingAsyncCalls = new Dictionary<Guid, IAsyncResult>();
      _passThroughAsyncCalls = new Dictionary<Guid, IGenericInvocation>();

      _stopCollectEvent = new AutoResetEvent(false);
      _collectorThread = new Thread(CollectUnreferencedProxies);
      // As a foreground thread it keeps the process alive until Dispose signals _stopCollectEvent
      // and joins it.
      _collectorThread.IsBackground = false;
      _collectorThread.Priority = ThreadPriority.BelowNormal;
      _collectorThread.Name = "Proxy Garbage Collector";
      // Copies the creating thread's UI culture so any culture-dependent text produced on the
      // collector thread matches the caller's.
      _collectorThread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
      _collectorThread.Start();
    }
    #endregion ctor (1)
    #region Properties (2)

    [SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode",
      Justification = "The source code is shared in other projects, and this property is used in other projects.")]
    public bool HasObjects
    {
      // Reads Count without taking _managedObjectsLock, so the value may already be stale when
      // returned.
      get { return _managedObjects.Count > 0; }
    }

    public IGenericInvocation LocalInvocation
    {
      // Returns this table so the caller can give it to the other side as the target for its
      // incoming calls.
      get { return this; }
    }
    #endregion Properties (2)
    #region Methods (39)

    // Public Methods (12) 

    public ObjectReference AddLocalObject<TInterface>(TInterface localObject)
    {
      // Only reference types can be null here; a boxed value-type argument is never null and skips
      // the check.
      if (typeof(TInterface).IsValueType == false &&
          (object)localObject == null)
      {
        throw new ArgumentNullException("localObject");
      }
      // Passes the static type TInterface, not the runtime type, so the entry is recorded under
      // that interface.
      ManagedObject managedObject = AddLocalObject(localObject, typeof(TInterface));
      return managedObject.Reference;
    }

    /// <summary>
    /// Registers an object under a reference chosen by the caller. Re-adding the same instance
    /// under the same reference raises its reference count; any other object, or a remote entry,
    /// already under that reference makes it throw InvalidOperationException.
    /// </summary>
    public void AddLocalObject(object localObject, ObjectReference objectReference)
    {
      lock (_managedObjectsLock)
      {
        if (_managedObjects.ContainsKey(objectReference))
        {
          ManagedLocalObject localMo = _managedObjects[objectReference] as ManagedLocalObject;
          if (localMo != null)
          {
            object localized = localMo.GetObject();
            // Identity comparison: an equal but different instance counts as a conflict.
            if (ReferenceEquals(localized, localObject))
            {
              localMo.IncreaseReferenceCount();
              return;
            }
          }
          string message = string.Format(
            CultureInfo.InvariantCulture,
            "Could not add the specified local object, another managed object was already registered with same reference: {0}",
            objectReference);
          throw new InvalidOperationException(message);
        }
        else
        {
          ManagedLocalObject localObjectInstance = new ManagedLocalObject(localObject, objectReference);
          _managedObjects.Add(localObjectInstance.Reference, localObjectInstance);
        }
      }
    }

    /// <summary>
    /// Returns default(TInterface) both for unknown references and for objects not assignable to
    /// TInterface, so the caller cannot tell these apart; for a value type that default is its zero
    /// value.
    /// </summary>
    public TInterface GetObject<TInterface>(ObjectReference objectReference)
    {
      lock (_managedObjectsLock)
      {
        if (_managedObjects.ContainsKey(objectReference) == false)
        {
          return default(TInterface);
        }

        object o = _managedObjects[objectReference].GetObject();
        if ((o is TInterface) == false)
        {
          return default(TInterface);
        }

        return (TInterface)o;
      }
    }

    public ReadOnlyCollection<ManagedObject> GetAllObjects()
    {
      lock (_managedObjectsLock)
      {
        // Copies the values under the lock so callers can enumerate the snapshot while the table
        // keeps changing.
        ReadOnlyCollection<ManagedObject> returnValue = new ReadOnlyCollection<ManagedObject>(_managedObjects.Values.ToList());
        return returnValue;
      }
    }

    /// <summary>
    /// Holds a strong reference in _keepAliveObjects until AllowCollection; Contains uses Equals,
    /// so an equal object already present is not added twice.
    /// </summary>
    public void KeepAlive(object o)
    {
      lock (_managedObjectsLock)
      {
        if (_keepAliveObjects.Contains(o) == false)
        {
          _keepAliveObjects.Add(o);
        }
      }
    }


    public void AllowCollection(object o)
    {
      lock (_managedObjectsLock)
      {
        if (_keepAliveObjects.Contains(o))
        {
          _keepAliveObjects.Remove(o);
        }
      }
    }

    /// <summary>
    /// Registers a call this side started on the other side, keyed by the proxy Id; Dictionary.Add
    /// throws on a duplicate Id. InvokeAsyncCallback removes the entry when completion arrives.
    /// </summary>
    public void AddAsyncCall(AsyncResultRemoteProxy asyncCall)
    {
      lock (_asyncCallsLock)
      {
        _outgoingAsyncCalls.Add(asyncCall.Id, asyncCall);
      }
    }


    /// <summary>
    /// Resolves a reference received from the other side. An existing entry, local or remote, is
    /// returned as is, so a reference to one of our own local objects resolves back to the original
    /// instance rather than a proxy.
    /// </summary>
    public object GetOrAddRemoteObject(ObjectReference reference)
    {
      lock (_managedObjectsLock)
      {
        if (_managedObjects.ContainsKey(reference))
        {
          object o = _managedObjects[reference].GetObject();
          if (o != null)
          {
            return o;
          }
          // The entry's object is gone, so the stale entry is dropped before the fresh proxy is
          // added under the same key; otherwise Add would throw.
          _managedObjects.Remove(reference);
        }
        object remoteObject = RemoteProxyFactory.CreateRemoteProxy(reference, this, _remoteInvocation);
        ManagedRemoteObject mo = new ManagedRemoteObject(reference, remoteObject);

        _managedObjects.Add(mo.Reference, mo);

        return remoteObject;
      }
    }
    
    [SuppressMessage("Microsoft.Reliability", "CA2001:AvoidCallingProblematicMethods")]
    public void RemoveObject(ObjectReference reference)
    {
      // Local entries are only removed when their reference count reaches zero; remote entries are
      // removed on the first call.
      ManagedObject mo = null;

      lock (_managedObjectsLock)
      {
        if (_managedObjects.ContainsKey(reference))
        {
          mo = _managedObjects[reference];

          // local object, can only be removed if our reference count is decreased to 0.
          ManagedLocalObject localObject = mo as ManagedLocalObject;
          if (localObject != null)
          {
            int count = localObject.DecreaseReferenceCount();
            if (count > 0)
            {
              return;
            }
          }

          _managedObjects.Remove(reference);
        }
      }

      // Release runs outside the lock. When it reports that a forced collection may be needed, the
      // weak reference goes to the GcOrdinator, which keeps forcing collections until that object
      // is gone.
      if (mo != null)
      {
        WeakReference weakReference;
        bool mightNeedForceCollect = mo.Release(out weakReference);
        if (mightNeedForceCollect)
        {
          _gcOrdinator.RegisterObjectToCollect(weakReference);
        }
      }
    }

    /// <summary>
    /// Interface-typed and delegate-typed arguments are passed by reference after being registered
    /// as local objects; everything else is passed by value. A null reference-type argument yields
    /// a null carrier, which InvokeMethod on the receiving table turns back into a null parameter.
    /// </summary>
    public ParameterCarrier WrapArgument<TArgumentType>(TArgumentType argument)
    {
      ParameterCarrier returnValue = null;

      if (typeof(TArgumentType).IsValueType == false && argument == null)
      {
        // return null as the value of a null object argument.
        return null;
      }

      if (typeof(TArgumentType).IsInterface ||
          typeof(Delegate).IsAssignableFrom(typeof(TArgumentType)))
      {
        // Calls the generic overload, so the entry is recorded under the argument's declared type,
        // and a repeated argument only raises the existing entry's reference count.
        ObjectReference objectReference = AddLocalObject(argument);
        returnValue = new ParameterCarrier(objectReference);
      }
      else
      {
        returnValue = ParameterCarrier.Create(argument);
      }
      return returnValue;
    }

    public void Dispose()
    {
      // Raising the priority lets the collector thread reach its wait sooner so the Join below
      // returns quickly.
      _collectorThread.Priority = ThreadPriority.Normal;
      TraceMot("Siganl CollectUnreferencedProxies thread to stop.");
      _stopCollectEvent.Set();

      // Join must finish before the event is closed; closing it while the collector loop still
      // waits on it would make WaitOne throw ObjectDisposedException.
      _collectorThread.Join();
      TraceMot("After CollectUnreferencedProxies thread stoped.");

      _stopCollectEvent.Close();

      lock (_managedObjectsLock)
      {
        // Only the object table is cleared; the async dictionaries and the keep-alive list keep
        // their contents.
        _managedObjects.Clear();
      }
      TraceMot("Disposed.");
    }


    // Private Methods (27) 

    private static bool MethodMemberFilter(MemberInfo memberInfo, object filterCriteria)
    {
      MethodReference method = filterCriteria as MethodReference;
      if (method == null)
      {
        throw new ArgumentException("Invalid filter criteria.", "filterCriteria");
      }
      if (memberInfo.Name == method.Name)
      {
        MethodInfo mi = memberInfo as MethodInfo;
        if (mi != null)
        {
          ParameterInfo[] parameterInfos = mi.GetParameters();
          if (method.ParameterTypes == null)
          {
            if (parameterInfos.Length == 0)
            {
              return true;
            }
          }
          else if (parameterInfos.Length == method.ParameterTypes.Count)
          {
            for (int i = 0; i < parameterInfos.Length; ++i)
            {
              Type lookupType = TypeParser.GetType(method.ParameterTypes[i]);
              // For by-ref types GetElementType yields the underlying type, so ref and out
              // parameters compare like their plain counterparts.
              if (lookupType.HasElementType && lookupType.IsByRef)
              {
                lookupType = lookupType.GetElementType();
              }
              Type destinationType = parameterInfos[i].ParameterType;
              if (destinationType.HasElementType && destinationType.IsByRef)
              {
                destinationType = destinationType.GetElementType();
              }

              if (destinationType != lookupType)
              {
                return false;
              }
            }
            return true;
          }
        }
      }
      return false;
    }

    /// <summary>
    /// Matches properties by name only; parameter types are ignored. Callers then accept the result
    /// only when exactly one member matched.
    /// </summary>
    private static bool PropertyMemberFilter(MemberInfo memberInfo, object filterCriteria)
    {
      MethodReference method = filterCriteria as MethodReference;
      if (method == null)
      {
        throw new ArgumentException("Invalid filter criteria.", "filterCriteria");
      }
      if (memberInfo.Name == method.Name)
      {
        // We can cannot just check against the PropertyInfo in case of three more
        // properties in the same interface. Here we accept any name collision.
        return true;
      }
      return false;
    }

    private static InvokeResult CreateInvokeResult(Exception exception)
    {
      ExceptionInfo info = ExceptionInfo.Create(exception);
      InvokeResult returnValue = new InvokeResult(info);
      return returnValue;
    }

    /// <summary>
    /// Events are only raised when the target is a proxy; for any other target the call is silently
    /// treated as a success.
    /// </summary>
    private static InvokeResult InvokeEvent(ManagedObject target, MethodReference method, object[] parameters)
    {
      RemoteProxyBase remoteProxy = target.GetObject() as RemoteProxyBase;
      if (remoteProxy != null)
      {
        remoteProxy.RaiseEvent(method.Name, parameters);
      }
      return new InvokeResult();
    }

    /// <summary>
    /// Type.FindMembers on an interface does not return members declared on the interfaces it
    /// inherits, so the search continues through GetInterfaces. The first non-empty result is
    /// returned, and an empty array when nothing matches anywhere.
    /// </summary>
    private static MemberInfo[] FindInterfaceMembers(Type interfaceType, MemberTypes memberType, BindingFlags bindingAttr, MemberFilter filter, object filterCriteria)
    {
      MemberInfo[] returnValue = interfaceType.FindMembers(memberType, bindingAttr, filter, filterCriteria);
      if (returnValue.Length != 0)
      {
        return returnValue;
      }

      Type[] baseInterfaces = interfaceType.GetInterfaces();
      foreach (Type type in baseInterfaces)
      {
        MemberInfo[] members = FindInterfaceMembers(type, memberType, bindingAttr, filter, filterCriteria);
        if (members.Length != 0)
        {
          return members;
        }
      }

      return new MemberInfo[] { };
    }

    [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "We have return any exception information to the remote invoker.")]
    private InvokeResult ConnectRemoteEvents(ManagedLocalObject target)
    {
      try
      {
        target.ConnectEvents(_remoteInvocation);
        return new InvokeResult();
      }
      catch (Exception exception)
      {
        return CreateInvokeResult(exception);
      }
    }

    private static string GetShortId(Guid id)
    {
      string idString = id.ToString("D");
      string shortString = idString.Substring(0, 8);
      return shortString;
    }

    private void TraceMot(string log)
    {
    }

    /// <summary>
    /// Finds or creates the local entry used to send localObject across. A proxy we already know is
    /// returned by its own entry, without touching any count, so the other side receives its
    /// original reference back.
    /// </summary>
    private ManagedObject AddLocalObject(object localObject, Type interfaceType)
    {
      lock (_managedObjectsLock)
      {
        RemoteProxyBase remoteProxy = localObject as RemoteProxyBase;
        ManagedObject managedObject;
        if (remoteProxy != null &&
            _managedObjects.TryGetValue(remoteProxy.ObjectReference, out managedObject))
        {
          return managedObject;
        }

        // First we try to find the object locally.
        foreach (KeyValuePair<ObjectReference, ManagedObject> pair in _managedObjects)
        {
          ManagedLocalObject local = pair.Value as ManagedLocalObject;
          // For object-typed operands == compares identity, so only the very same instance is
          // reused.
          if (local != null && local.LocalObject == localObject)
          {
            bool isInterfaceMatch = true;

            if (interfaceType != null &&
                local.Reference.ImplementedInterface != null)
            {
              // If the stored interface differs, or cannot be resolved (Type.GetType then returns
              // null), the scan goes on. The same instance can therefore own several entries, one
              // per interface it was sent as.
              Type interfaceImplemented = Type.GetType(local.Reference.ImplementedInterface);
              isInterfaceMatch = (interfaceImplemented == interfaceType);
            }

            if (isInterfaceMatch)
            {
              local.IncreaseReferenceCount();
              return local;
            }
          }
        }

        managedObject = new ManagedLocalObject(localObject, interfaceType);
        _managedObjects.Add(managedObject.Reference, managedObject);
        return managedObject;
      }
    }

    /// <summary>
    /// Builds the result carrier for the return value plus one carrier for each ref or out
    /// parameter, in declaration order. For Foo(int a, out string b, ref int c), byRefCarriers
    /// holds b then c. MethodInfo.Invoke writes the outgoing values back into parameterValues,
    /// which is where they are read from. Without by-ref parameters the list stays null.
    /// </summary>
    private InvokeResult CreateInvokeResult(object returnValue, Type returnType, ParameterInfo[] parameterInfos, object[] parameterValues)
    {
      ParameterCarrier returnCarrier = CreateParameterCarrier(returnValue, returnType);

      List<ParameterCarrier> byRefCarriers = null;
      if (parameterInfos != null && parameterValues != null)
      {
        for (int i = 0; i < parameterInfos.Length; ++i)
        {
          if (parameterInfos[i].ParameterType.IsByRef && parameterInfos[i].ParameterType.HasElementType)
          {
            if (byRefCarriers == null)
            {
              byRefCarriers = new List<ParameterCarrier>();
            }
            byRefCarriers.Add(CreateParameterCarrier(parameterValues[i], parameterInfos[i].ParameterType.GetElementType()));
          }
        }
      }

      InvokeResult returnValue = new InvokeResult(returnCarrier, byRefCarriers);
      return returnValue;
    }

    /// <summary>
    /// A null value yields a null carrier whatever the type. The branch depends first on the
    /// declared type (interface, KeyValuePair) and only then on the runtime type (Control,
    /// UIElement).
    /// </summary>
    private ParameterCarrier CreateParameterCarrier(object parameterValue, Type parameterType)
    {
      ParameterCarrier returnValue = null;
      if (parameterValue != null)
      {
        if (parameterType.IsInterface)
        {
          // Interface-typed values are always sent by reference, even when the runtime object
          // could be serialized.
          ManagedObject mo = AddLocalObject(parameterValue, parameterType);
          returnValue = new ParameterCarrier(mo.Reference);
        }
        else if (parameterType.IsGenericType && parameterType.GetGenericTypeDefinition() == typeof(KeyValuePair<,>))
        {
          // A bit hard coded but will general solution will work only for a too small performance bonus.
          KeyValuePairCarrier kvp = new KeyValuePairCarrier();
          kvp.KeyValuePairType = parameterType.AssemblyQualifiedName;
          PropertyInfo keyProperty = parameterType.GetProperty("Key");
          object key = keyProperty.GetGetMethod().Invoke(parameterValue, null);
          kvp.Key = CreateParameterCarrier(key, keyProperty.PropertyType);

          PropertyInfo valueProperty = parameterType.GetProperty("Value");
          object value = valueProperty.GetGetMethod().Invoke(parameterValue, null);
          kvp.Value = CreateParameterCarrier(value, valueProperty.PropertyType);

          returnValue = ParameterCarrier.Create(kvp);
        }
        else if (parameterValue is Control || parameterValue is UIElement)
        {
          // WinForms and WPF controls are registered under IUiControl so the other side can
          // address them, for example through #GetControlSize.
          ManagedObject mo = AddLocalObject(parameterValue, typeof(IUiControl));
          returnValue = new ParameterCarrier(mo.Reference);
        }
        else
        {
          returnValue = ParameterCarrier.Create(parameterValue);
        }
      }
      return returnValue;
    }


    [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Right")]
    private InvokeResult InvokeAsyncBeginMethod(ManagedObject target, MethodReference method, object[] parameters)
    {
      // The interceptor is bound to the async result reference, so callbacks and progress raised
      // here are forwarded to the other side under the same Guid.
      AsyncCallbackInterceptor interceptor = new AsyncCallbackInterceptor(this, _remoteInvocation, method.AsyncResultReference);

      // Initialize the callbacks.
      for (int i = 0; i < method.ParameterTypes.Count; ++i)
      {
        // Each slot whose declared type is a callback type is overwritten with the interceptor's
        // delegate, replacing whatever value was unwrapped for it.
        Type parameterType = TypeParser.GetType(method.ParameterTypes[i]);
        if (parameterType == typeof(AsyncCallback))
        {
          parameters[i] = interceptor.GetAsyncCallback();
        }
        if (parameterType == typeof(ProgressCallback))
        {
          parameters[i] = interceptor.GetProgressCallback();
        }
        if (parameterType.IsGenericType && parameterType.GetGenericTypeDefinition() == typeof(ProgressCallback<>))
        {
          parameters[i] = interceptor.GetProgressCallback(parameterType.GetGenericArguments()[0]);
        }
      }

      // An explicit interface in the method reference takes precedence over the interface recorded
      // for the target.
      Type interfaceType = String.IsNullOrEmpty(method.Interface) ? TypeParser.GetType(target.Reference.ImplementedInterface) : TypeParser.GetType(method.Interface);

      MemberInfo[] members = FindInterfaceMembers(interfaceType, MemberTypes.Method, BindingFlags.Instance | BindingFlags.Public, MethodMemberFilter, method);

      if (members.Length == 1 && members[0] is MethodInfo)
      {
        MethodInfo memberMethod = (MethodInfo)members[0];

        object targetObject = target.GetObject();
        try
        {
          IAsyncResult asyncResult = memberMethod.Invoke(targetObject, parameters) as IAsyncResult;

          if (asyncResult == null)
          {
            string msg = string.Format(CultureInfo.InvariantCulture,
              "The call to the asynchronous begin method {0} returned NULL.",
              memberMethod.Name);
            return CreateInvokeResult(new InvalidOperationException(msg));
          }

          lock (_asyncCallsLock)
          {
            // The IAsyncResult is kept under the Guid so the matching end or cancel call can pass
            // it back. A duplicate Guid makes Add throw inside the try, and the caller gets it as
            // an error result.
            _incomingAsyncCalls.Add(method.AsyncResultReference, asyncResult);
          }
        }
        catch (Exception e)
        {
          return CreateInvokeResult(e);
        }
      }
      else
      {
        throw new InvalidOperationException("The method to be invoked could not be found.");
      }
      // A successful begin returns an empty result; the actual value is only produced by the
      // matching end call.
      return new InvokeResult();
    }

    /// <summary>
    /// Invokes the getter found on the target's interface. A TargetInvocationException is unwrapped
    /// so the caller sees the exception the getter itself threw; other reflection exceptions
    /// propagate.
    /// </summary>
    private InvokeResult InvokePropertyGet(ManagedObject target, MethodReference method)
    {
      Type interfaceType = string.IsNullOrEmpty(method.Interface) ? TypeParser.GetType(target.Reference.ImplementedInterface) : TypeParser.GetType(method.Interface);
      MemberInfo[] members = FindInterfaceMembers(interfaceType, MemberTypes.Property, BindingFlags.Instance | BindingFlags.Public, PropertyMemberFilter, method);

      if (members.Length == 1 && members[0] is PropertyInfo)
      {
        PropertyInfo property = (PropertyInfo)members[0];
        Type propertyType = property.PropertyType;
        MethodInfo getMethod = property.GetGetMethod();

        object targetObject = target.GetObject();

        object returnValue = null;
        Exception exception = null;
        try
        {
          returnValue = getMethod.Invoke(targetObject, null);
        }
        catch (TargetInvocationException e)
        {
          exception = e.InnerException ?? e;
        }

        InvokeResult result = exception == null ? CreateInvokeResult(returnValue, propertyType, null, null) :
          CreateInvokeResult(exception);
        return result;
      }
      else
      {
        throw new InvalidOperationException("The property to be invoked could not be found.");
      }
    }

    /// <summary>
    /// The interface always comes from the target's recorded reference here; method.Interface is
    /// not consulted. A setter returns null, so the result carrier on success is null.
    /// </summary>
    private InvokeResult InvokePropertySet(ManagedObject target, MethodReference method, object value)
    {
      Type interfaceType = TypeParser.GetType(target.Reference.ImplementedInterface);
      MemberInfo[] members = FindInterfaceMembers(interfaceType, MemberTypes.Property, BindingFlags.Instance | BindingFlags.Public, PropertyMemberFilter, method);

      if (members.Length == 1 && members[0] is PropertyInfo)
      {
        PropertyInfo property = (PropertyInfo)members[0];
        Type propertyType = property.PropertyType;
        MethodInfo getMethod = property.GetSetMethod();

        object targetObject = target.GetObject();

        object returnValue = null;
        Exception exception = null;
        try
        {
          returnValue = getMethod.Invoke(targetObject, new object[] { value });
        }
        catch (TargetInvocationException e)
        {
          exception = e.InnerException ?? e;
        }

        InvokeResult result = exception == null ? CreateInvokeResult(returnValue, propertyType, null, null) :
          CreateInvokeResult(exception);
        return result;
      }
      throw new InvalidOperationException("The method to be invoked could not be found.");
    }

    /// <summary>
    /// The cast requires a local entry and happens before the switch, so every call through this
    /// method, not only the special ones, needs a ManagedLocalObject; InvokeMethod diverts proxy
    /// targets before reaching here. Names starting with '#' are handled before any reflection
    /// lookup.
    /// </summary>
    private InvokeResult InvokeSynchroneousMethod(ManagedObject target, MethodReference method, object[] parameters)
    {
      // Shortcut method for GetControlSize
      // We need to do this because the remote type
      // we load here has another type of Size
      // than the Size requested.
      // SO we reload the Size used for these
      // return values and than reassemble the Size.
      ManagedLocalObject managedTarget = (ManagedLocalObject)target;
      switch (method.Name)
      {
        case "#GetControlSize":
          return InvokeGetControlSizeMethod(target);
        case "#ConnectRemoteEvents":
          return ConnectRemoteEvents(managedTarget);
      }

      Type interfaceType = String.IsNullOrEmpty(method.Interface) ? TypeParser.GetType(target.Reference.ImplementedInterface) : TypeParser.GetType(method.Interface);

      MemberInfo[] members = FindInterfaceMembers(interfaceType, MemberTypes.Method, BindingFlags.Instance | BindingFlags.Public, MethodMemberFilter, method);

      if (members.Length == 1 && members[0] is MethodInfo)
      {
        MethodInfo memberMethod = (MethodInfo)members[0];
        Type memberMethodReturnType = memberMethod.ReturnType;

        object targetObject = target.GetObject();

        object returnValue = null;
        Exception exception = null;
        try
        {
          // Invoke writes ref and out values back into parameters, and CreateInvokeResult reads
          // them from there.
          returnValue = memberMethod.Invoke(targetObject, parameters);
        }
        catch (TargetInvocationException e)
        {
          exception = e.InnerException ?? e;
        }

        InvokeResult result = exception == null ? CreateInvokeResult(returnValue,
          memberMethodReturnType, memberMethod.GetParameters(), parameters) : CreateInvokeResult(exception);
        return result;
      }
      else
      {
        throw new InvalidOperationException("The method to be invoked could not be found.");
      }
    }

    [SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
    private InvokeResult InvokeGetControlSizeMethod(ManagedObject target)
    {
      Size size = Size.Empty;
      object controlObj = target.GetObject();

      if (controlObj != null)
      {
        // Must cast to conrol specifically here because size is not on the interface.
        // Propably the same if we implment the interface in that way, as a property.
        if (controlObj is Control)
        {
          Control control = controlObj as Control;
          if (control.PreferredSize.Height > 0 && control.PreferredSize.Width > 0)
          {
            size = control.PreferredSize;
          }
          else
          {
            size = control.Size;
          }
        }
        // WPF control.
        else if (controlObj is UIElement)
        {
          UIElement element = (UIElement)controlObj;
          // DesiredSize is only updated by Measure, so it must be called before DesiredSize is
          // read.
          element.Measure(new System.Windows.Size(Double.PositiveInfinity, Double.PositiveInfinity));

          if (element.DesiredSize.Height > 0 && element.DesiredSize.Width > 0)
          {
            var elementSize = element.DesiredSize;
            size = new Size((int)elementSize.Width, (int)elementSize.Height);
          }
          else if (element is UserControl)
          {
            UserControl control = (UserControl)element;
            if (!Double.IsNaN(control.Width) && !Double.IsNaN(control.Height) &&
              control.Width > 0.0 && control.Height > 0.0)
            {
              int width = (int) control.Width;
              int height = (int) control.Height;
              size = new Size(width, height);
            }
          }
        }
      }
      return CreateInvokeResult(size, typeof(Size), null, null);
    }

    /// <summary>
    /// The target is a proxy created by another table. The call goes straight to that table's
    /// PassThroughInvoke, with our own _remoteInvocation as the channel for later callbacks, and
    /// the returned result is processed by PassThroughResultHandler before its InvokeResult is
    /// returned.
    /// </summary>
    private InvokeResult ShortCutInvokeMethod(RemoteProxyBase remoteProxy, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers)
    {
      IPassThroughInvoker passThroughInvoker = remoteProxy.ManagedObjectTable as IPassThroughInvoker;
      if (passThroughInvoker == null)
      {
        throw new RemoteCallException("RemoteInvocation does not implement IPassThroughInvoker");
      }
      PassThroughResult passThroughResult = passThroughInvoker.PassThroughInvoke(remoteProxy.ObjectReference, method, parameterCarriers, _remoteInvocation);

      PassThroughResultHandler handler = new PassThroughResultHandler(this);
      handler.Hanlde(passThroughResult);
      return passThroughResult.Result;
    }

    /// <summary>
    /// When the target is a proxy, the dispose request is forwarded to the table that owns it;
    /// unknown references are ignored. The lock only covers the lookup.
    /// </summary>
    private void ShortCutInvokeDispose(ObjectReference target)
    {
      ManagedObject managedObject;
      lock (_managedObjectsLock)
      {
        if (_managedObjects.TryGetValue(target, out managedObject) == false)
        {
          return;
        }
      }
      RemoteProxyBase remoteProxy = managedObject.GetObject() as RemoteProxyBase;
      if (remoteProxy != null)
      {
        IPassThroughInvoker passThroughInvoker = remoteProxy.ManagedObjectTable as IPassThroughInvoker;
        if (passThroughInvoker == null)
        {
          throw new RemoteCallException("RemoteInvocation does not implement IPassThroughInvoker");
        }
        passThroughInvoker.PassThroughDispose(remoteProxy.ObjectReference);
      }
    }

    /// <summary>
    /// Runs a registered delegate with DynamicInvoke and builds the result from the delegate
    /// method's return type and parameters, so its ref and out values come back as well.
    /// </summary>
    private InvokeResult InvokeDelegate(ManagedObject target, object[] parameters)
    {
      if (target == null)
      {
        throw new ArgumentNullException("target");
      }
      object targetObject = target.GetObject();
      Delegate targetDelegate = targetObject as Delegate;
      if (targetDelegate == null)
      {
        throw new ArgumentException("Target must be a delegate.", "target");
      }
      object returnValue = null;
      Exception exception = null;
      try
      {
        returnValue = targetDelegate.DynamicInvoke(parameters);
      }
      catch (TargetInvocationException e)
      {
        exception = e.InnerException ?? e;
      }

      InvokeResult result = exception == null ? CreateInvokeResult(returnValue,
        targetDelegate.Method.ReturnType, targetDelegate.Method.GetParameters(), parameters) : CreateInvokeResult(exception);
      return result;
    }

    /// <summary>
    /// WaitOne returns false after each one-second timeout and true once Dispose sets the event, so
    /// this runs one collection pass per second until stopped.
    /// </summary>
    private void CollectUnreferencedProxies()
    {
      TraceMot("New CollectUnreferencedProxies thread started.");

      while (_stopCollectEvent.WaitOne(ProxyCollectionSpan, true) == false)
      {
        IEnumerable<ManagedObject> proxies = GetUnreferencedProxies();
        DeleteUnreferencedProxies(proxies);
      }
      TraceMot("CollectUnreferencedProxies thread stopped.");
    }

    private IEnumerable<ManagedObject> GetUnreferencedProxies()
    {
      lock (_managedObjectsLock)
      {
        // ToList copies the entries inside the lock so the pass can walk them after the lock is
        // released.
        IEnumerable<ManagedObject> remoteObjects =
          _managedObjects.Values.Where(it => it is ManagedRemoteObject).ToList();
        return remoteObjects;
      }
    }

    private void DeleteUnreferencedProxies(IEnumerable<ManagedObject> unreferencedProxies)
    {
      foreach (ManagedRemoteObject proxy in unreferencedProxies)
      {
        CollectManagedRemoteObject(proxy);
      }
    }

    /// <summary>
    /// IsAlive is checked again inside the lock because the proxy may have been handed out in the
    /// meantime. An entry that was removed, or replaced by GetOrAddRemoteObject with a new proxy
    /// under the same reference, is left alone.
    /// </summary>
    private void CollectManagedRemoteObject(ManagedRemoteObject proxy)
    {
      if (proxy.IsAlive)
      {
        return;
      }
      lock (_managedObjectsLock)
      {
        if (proxy.IsAlive)
        {
          return;
        }
        ManagedObject current;
        if (!_managedObjects.TryGetValue(proxy.Reference, out current) || current != proxy)
        {
          return;
        }
        _managedObjects.Remove(proxy.Reference);
      }

      WeakReference weakReference;
      // Remote entries are expected never to request a forced collection; a different answer makes
      // this throw NotSupportedException.
      bool mightNeedForceCollect = proxy.Release(out weakReference);
      if (mightNeedForceCollect)
      {
        throw new NotSupportedException("Rule of force GC changed, the implementation have to be updated.");
      }

      try
      {
        // Tells the other side it may release the object; any exception from that call is ignored
        // and the pass moves on to the next proxy.
        _remoteInvocation.InvokeDispose(proxy.Reference);
      }
      catch (Exception)
      {
      }
    }
    #endregion Methods (39)

    #region IPassThroughInvoker Members

    /// <summary>
    /// Called by another table whose proxy targets one of our proxies. For an async begin, the
    /// caller's callbackInvocation is recorded under the async Guid so that callbacks, progress and
    /// cancel arriving here for that Guid are routed back to it. After an end call the record is
    /// removed.
    /// </summary>
    PassThroughResult IPassThroughInvoker.PassThroughInvoke(ObjectReference objectReference, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers,
      IGenericInvocation callbackInvocation)
    {
      if (method.MethodType == MethodType.AsyncBeginMethod)
      {
        lock (_asyncCallsLock)
        {
          // A second begin with the same async Guid makes Add throw before the remote call is
          // made.
          _passThroughAsyncCalls.Add(method.AsyncResultReference, callbackInvocation);
        }
      }

      //invoke cross framework direct
      InvokeResult invokeResult = _remoteInvocation.InvokeMethod(objectReference, method, parameterCarriers);

      PassThroughResultBuilder builder = new PassThroughResultBuilder(this);

      PassThroughResult passThroughResult = builder.Build(invokeResult);

      // Remove the async once the call has been succefully ended.
      if (method.MethodType == MethodType.AsyncEndMethod)
      {
        lock (_asyncCallsLock)
        {
          if (_passThroughAsyncCalls.ContainsKey(method.AsyncResultReference))
          {
            _passThroughAsyncCalls.Remove(method.AsyncResultReference);
          }
        }
      }
      return passThroughResult;
    }

    void IPassThroughInvoker.PassThroughDispose(ObjectReference objectReference)
    {
      _remoteInvocation.InvokeDispose(objectReference);
    }

    #endregion

    #region IGenericInvocation Members

    /// <summary>
    /// The order matters: ShortCutInvokeDispose needs the entry that RemoveObject may remove right
    /// after.
    /// </summary>
    void IGenericInvocation.InvokeDispose(ObjectReference target)
    {
      ShortCutInvokeDispose(target);
      RemoveObject(target);
    }

    /// <summary>
    /// Async callback and progress messages are addressed by the async Guid in reference.Id, not by
    /// a table entry, so they are handled before the lookup.
    /// </summary>
    InvokeResult IGenericInvocation.InvokeMethod(ObjectReference target, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers)
    {
      if (method.MethodType == MethodType.AsyncCallback)
      {
        return InvokeAsyncCallback(target);
      }
      else if (method.MethodType == MethodType.AsyncProgress)
      {
        return InvokeAsyncProgress(target, parameterCarriers);
      }

      ManagedObject targetObject;

      lock (_managedObjectsLock)
      {
        if (_managedObjects.ContainsKey(target))
        {
          targetObject = _managedObjects[target];
        }
        else
        {
          // An event for an unknown target is ignored; any other call throws RemoteCallException
          // naming the interface, the method and the reference Id.
          if (method.MethodType == MethodType.Event)
          {
            return new InvokeResult();
          }
          else
          {
            string methodName = string.IsNullOrEmpty(method.Interface) ? method.Name : method.Interface + "." + method.Name;
            Type type = TypeParser.GetType(target.ImplementedInterface);

            string message = string.Format(CultureInfo.InvariantCulture, "Invoke method {0} lost target {1}[{2}].", methodName, type.FullName, target.Id);

            throw new RemoteCallException(message);
          }
        }
      }

      // Events still go to InvokeEvent, because raising an event needs the proxy itself.
      if (method.MethodType != MethodType.Event)
      {
        RemoteProxyBase remoteProxy = targetObject.GetObject() as RemoteProxyBase;
        if (remoteProxy != null)
        {
          return ShortCutInvokeMethod(remoteProxy, method, parameterCarriers);
        }
      }

      List<object> parameters = new List<object>();
      if (parameterCarriers != null)
      {
        foreach (ParameterCarrier pdi in parameterCarriers)
        {
          if (pdi == null)
          {
            parameters.Add(null);
          }
          else
          {
            // Object references become local objects or proxies through GetOrAddRemoteObject, and
            // callback proxies are converted into delegates the target method can call.
            if (pdi.IsObjectReference)
            {
              object o = GetOrAddRemoteObject(pdi.ResolveObjectReference());
              CallbackProxyBase callback = o as CallbackProxyBase;
              parameters.Add(callback != null ? callback.CreateDelegate(): o);
            }
            else
            {
              object argument = ParameterCarrier.Resolve(pdi);
              parameters.Add(argument);
            }
          }
        }
      }

      // A method type not listed in the switch leaves the result null.
      InvokeResult returnValue = null;
      switch (method.MethodType)
      {
        case MethodType.Method:
          returnValue = InvokeSynchroneousMethod(targetObject, method, parameters.ToArray());
          break;
        case MethodType.PropertyGet:
          returnValue = InvokePropertyGet(targetObject, method);
          break;
        case MethodType.PropertySet:
          if (parameters.Count != 1)
          {
            throw new ArgumentException("For MethodReferences of type PropertySet exactly 1 parameter must be passed in.", "parameterCarriers");
          }
          returnValue = InvokePropertySet(targetObject, method, parameters[0]);
          break;
        case MethodType.Event:
          returnValue = InvokeEvent(targetObject, method, parameters.ToArray());
          break;
        case MethodType.AsyncBeginMethod:
          returnValue = InvokeAsyncBeginMethod(targetObject, method, parameters.ToArray());
          break;
        case MethodType.AsyncEndMethod:
          returnValue = InvokeAsyncEndMethod(targetObject, method);
          break;
        case MethodType.AsyncCancelMethod:
          returnValue = InvokeAsyncCancelMethod(targetObject, method);
          break;
        case MethodType.DelegateInvoke:
          returnValue = InvokeDelegate(targetObject, parameters.ToArray());
          break;
      }
      return returnValue;
    }
    #endregion

    /// <summary>
    /// A cancel for a pass-through call goes back to the dispatcher that started it. Otherwise the
    /// stored IAsyncResult, or null for an unknown Guid, is passed as the only argument of the
    /// cancel method. The entry stays in place so the end call can still find it.
    /// </summary>
    private InvokeResult InvokeAsyncCancelMethod(ManagedObject targetObject, MethodReference method)
    {
      IGenericInvocation callDispatcher = null;

      lock (_asyncCallsLock)
      {
        if (_passThroughAsyncCalls.ContainsKey(method.AsyncResultReference))
        {
          callDispatcher = _passThroughAsyncCalls[method.AsyncResultReference];
        }
      }
      if (callDispatcher != null)
      {
        InvokeResult returnValue = callDispatcher.InvokeMethod(targetObject.Reference, method, null);
        return returnValue;
      }

      IAsyncResult asyncResult = null;
      lock (_asyncCallsLock)
      {
        if (_incomingAsyncCalls.ContainsKey(method.AsyncResultReference))
        {
          asyncResult = _incomingAsyncCalls[method.AsyncResultReference];
        }
      }
      return InvokeSynchroneousMethod(targetObject, method, new object[] { asyncResult });
    }

    /// <summary>
    /// Progress for a pass-through call is forwarded to its dispatcher; otherwise the first carrier
    /// is resolved and reported to the matching outgoing proxy if it is a ProgressInfo. Unknown
    /// Guids and other payloads are ignored, and an empty result is returned either way.
    /// </summary>
    private InvokeResult InvokeAsyncProgress(ObjectReference reference, IEnumerable<ParameterCarrier> parameterCarriers)
    {
      IGenericInvocation callDispatcher = null;

      lock (_asyncCallsLock)
      {
          if (_passThroughAsyncCalls.ContainsKey(reference.Id))
          {
              callDispatcher = _passThroughAsyncCalls[reference.Id];
          }
      }
      if (callDispatcher != null)
      {
          InvokeResult returnValue = callDispatcher.InvokeMethod(reference, new MethodReference(MethodType.AsyncProgress), parameterCarriers);
          return returnValue;
      }
      
        AsyncResultRemoteProxy proxy = null;
        lock (_asyncCallsLock)
        {
            if (_outgoingAsyncCalls.ContainsKey(reference.Id))
            {
                proxy = _outgoingAsyncCalls[reference.Id];
            }
        }
        if (proxy != null)
        {
            ParameterCarrier progressInfoParameter = parameterCarriers.FirstOrDefault();
            if (progressInfoParameter != null)
            {
                var progressInfo = ParameterCarrier.Resolve(progressInfoParameter) as ProgressInfo;
                if (progressInfo != null)
                {
                    // Trigger progress to report on the called.
                    proxy.ReportProgress(progressInfo);
                }
            }
            
        }
      return new InvokeResult();
    }

    /// <summary>
    /// Taking the IAsyncResult out of the dictionary means a second end call for the same Guid
    /// passes null instead of the original result.
    /// </summary>
    private InvokeResult InvokeAsyncEndMethod(ManagedObject targetObject, MethodReference method)
    {
      IAsyncResult asyncResult = null;
      lock (_asyncCallsLock)
      {
        if (_incomingAsyncCalls.ContainsKey(method.AsyncResultReference))
        {
          asyncResult = _incomingAsyncCalls[method.AsyncResultReference];
          _incomingAsyncCalls.Remove(method.AsyncResultReference);
        }
      }

      return InvokeSynchroneousMethod(targetObject, method, new object[] { asyncResult });
    }

    /// <summary>
    /// A completion for a pass-through call goes to its dispatcher. Otherwise the outgoing proxy is
    /// removed and marked completed, so later progress for the same Guid is ignored; an unknown
    /// Guid throws ArgumentException.
    /// </summary>
    private InvokeResult InvokeAsyncCallback(ObjectReference reference)
    {
      IGenericInvocation callDispatcher = null;

      lock (_asyncCallsLock)
      {
        if (_passThroughAsyncCalls.ContainsKey(reference.Id))
        {
          callDispatcher = _passThroughAsyncCalls[reference.Id];
        }
      }
      if (callDispatcher != null)
      {
        InvokeResult returnValue = callDispatcher.InvokeMethod(reference, new MethodReference(MethodType.AsyncCallback), null);
        return returnValue;
      }

      AsyncResultRemoteProxy proxy = null;
      lock (_asyncCallsLock)
      {
        Guid id = reference.Id;
        if (_outgoingAsyncCalls.ContainsKey(id))
        {
          proxy = _outgoingAsyncCalls[id];
          _outgoingAsyncCalls.Remove(id);
        }
      }

      if (proxy == null)
      {
        throw new ArgumentException("Invalid guid used in remote async callback.");
      }
      proxy.SetCompleted(true);
      return new InvokeResult();
    }

    #region Fields (13)

    /// <summary>
    /// Collector polling interval in milliseconds.
    /// </summary>
    private const int ProxyCollectionSpan = 1 * 1000; // 1 second.

    private readonly string _id;

    // Keeps alive object instances. @LocalObject: KeepAlive/AllowCollection: o:Object
    private readonly Dictionary<ObjectReference, ManagedObject> _managedObjects;
    /// <summary>
    /// Guards both _managedObjects and _keepAliveObjects.
    /// </summary>
    private readonly object _managedObjectsLock;
    private readonly IGenericInvocation _remoteInvocation;
    /// <summary>
    /// Strong references that keep objects alive between KeepAlive and AllowCollection.
    /// </summary>
    private readonly List<object> _keepAliveObjects;

    private readonly Thread _collectorThread;
    private readonly AutoResetEvent _stopCollectEvent;

    private readonly GcOrdinator _gcOrdinator;
    /// <summary>
    /// Separate from _managedObjectsLock; it guards the three async dictionaries below.
    /// </summary>
    private readonly object _asyncCallsLock = new object();
    /// <summary>
    /// Calls this side began on the other side, keyed by proxy Id; _incomingAsyncCalls holds begin
    /// results for calls the other side began here, keyed by the async result reference.
    /// </summary>
    private readonly Dictionary<Guid, AsyncResultRemoteProxy> _outgoingAsyncCalls;
    private readonly Dictionary<Guid, IAsyncResult> _incomingAsyncCalls;

    /// <summary>
    /// Maps the async Guid of a forwarded call to the dispatcher that started it, so its callback,
    /// progress and cancel messages can be routed back.
    /// </summary>
    private readonly Dictionary<Guid, IGenericInvocation> _passThroughAsyncCalls;
    #endregion Fields (13)

    #region Nested Classes (1)

    /// <summary>
    /// Holds weak references to released objects that may need a forced collection. While any of
    /// them is alive, a single thread-pool worker forces a collection up to their highest
    /// generation every five seconds.
    /// </summary>
    private class GcOrdinator
    {
      #region ctor (1)

      public GcOrdinator()
      {
        _objectsToCollect = new List<WeakReference>();
        _objectsLock = new object();
        _bgThreadRunning = false;
      }

      #endregion ctor (1)

      #region Methods (4)

      // Public Methods (1) 

      public void RegisterObjectToCollect(WeakReference weakReference)
      {
        if (weakReference == null)
        {
          throw new ArgumentNullException("weakReference");
        }

        if (weakReference.IsAlive == false)
        {
          return;
        }

        lock (_objectsLock)
        {
          _objectsToCollect.Add(weakReference);

          if (_bgThreadRunning == false)
          {
            TraceLine("Start new GC ordinator thread.");
            ThreadPool.QueueUserWorkItem(GcThread);
            _bgThreadRunning = true;
          }
        }
      }

      // Private Methods (3) 

      private static int GetGeneration(WeakReference wref)
      {
        if (wref == null)
        {
          return 0;
        }

        object target = wref.Target;
        if (target == null)
        {
          return 0;
        }

        return GC.GetGeneration(target);
      }

      /// <summary>
      /// The worker stops once the list is empty, and it clears _bgThreadRunning under the same
      /// lock RegisterObjectToCollect uses, so a registration that comes in after the check starts
      /// a new worker. Exceptions are logged and the loop continues.
      /// </summary>
      private void GcThread(object state)
      {
        Thread.Sleep(100);
        while (true)
        {
          try
          {
            ClearCollectedReferences();

            int maxGeneration = 0;
            lock (_objectsLock)
            {
              if (_objectsToCollect.Count == 0)
              {
                TraceLine("There is no alive object, GC ordinator thread will stop.");
                _bgThreadRunning = false;
                break;
              }

              // The list is known to be non-empty here, so Max cannot fail. With generations 0, 2
              // and 1 the collection below runs for generation 2.
              maxGeneration = _objectsToCollect.Select(GetGeneration).Max();
            }

            ForceGc(maxGeneration);
            Thread.Sleep(5 * 1000);
          }
          catch (Exception e)
          {
            TraceLine("Got exception in the GC thread of {0}: {1}", typeof (ManagedObjectTable).Name,
              e.ToString());
          }
        }
      }

      /// <summary>
      /// Removes dead references in place; the index is not advanced after RemoveAt because the
      /// next element moves into that slot.
      /// </summary>
      private void ClearCollectedReferences()
      {
        lock (_objectsLock)
        {
          int index = 0;
          while (index < _objectsToCollect.Count)
          {
            if (_objectsToCollect[index].IsAlive)
            {
              ++index;
            }
            else
            {
              TraceLine("Object at index {0} not alive, removed from the list.", index);
              _objectsToCollect.RemoveAt(index);
            }
          }
        }
      }

      [SuppressMessage("Microsoft.Reliability", "CA2001:AvoidCallingProblematicMethods", MessageId = "System.GC.Collect")]
      private void ForceGc(int maxGeneration)
      {
        TraceLine("Start forced GC with generation {0}.", maxGeneration);
        // The second collection reclaims objects that only became unreachable after their
        // finalizers ran.
        GC.Collect(maxGeneration, GCCollectionMode.Forced);
        GC.WaitForPendingFinalizers();
        GC.Collect(maxGeneration, GCCollectionMode.Forced);
      }

      private void TraceLine(string format, params object[] args)
      {
      }

      #endregion Methods (4)

      #region Fields (3)

      // For the automatic GC tunning thread, outer handles not automatically collected.
      private readonly List<WeakReference> _objectsToCollect;
      private readonly object _objectsLock;
      /// <summary>
      /// Read and written only under _objectsLock.
      /// </summary>
      private bool _bgThreadRunning;

      #endregion Fields (3)
    }
    #endregion Nested Classes (1)
  }
}
