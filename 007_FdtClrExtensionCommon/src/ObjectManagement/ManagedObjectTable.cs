/*
 * Keeps a table that maps object references to managed entries: local objects exposed to the other
 * side, and proxies that stand in for remote objects. It also dispatches each incoming generic
 * invocation to the right entry through reflection. InvokeMethod finds the target under
 * _managedObjectsLock and unwraps the parameter carriers into objects. It then either forwards the
 * call to the table that owns a remote proxy or reflects into the local object and wraps the
 * return and ref/out values back into carriers. Asynchronous calls are tracked in three
 * dictionaries guarded by _asyncCallsLock, keyed by the async call GUID. A foreground collector
 * thread, started in the constructor and stopped only by Dispose, wakes every second to drop dead
 * remote proxies and tell the remote side to dispose them. Objects released through RemoveObject
 * are handed to GcOrdinator as weak references, and it forces collections until they die.
 */
namespace Fdt.ClrExtension.Common.ObjectManagement
{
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
using Exceptions;
using Interfaces;
using Messages;
using Messages.PassThroughInvocation;
using ObjectManagement.PassThroughInvocation;
using RemoteProxies;
using Size = System.Drawing.Size;

/// <summary>
/// This class is thread safe.
/// </summary>
internal class ManagedObjectTable : IGenericInvocation, IManagedObjectTable, IDisposable, IPassThroughInvoker
{
    #region Constants and Fields

    /// <summary>
    /// Sleep interval of the collector thread between passes. It is used as the WaitOne timeout, so
    /// a stop signal from Dispose ends the wait at once instead of after a full interval.
    /// </summary>
    private const int ProxyCollectionSpan = 1000; // ms

    /// <summary>
    /// Guards _outgoingAsyncCalls, _incomingAsyncCalls and _passThroughAsyncCalls. It is a separate
    /// lock from _managedObjectsLock, which guards the object table.
    /// </summary>
    private readonly object _asyncCallsLock = new object();
    /// <summary>
    /// The first eight hex digits of a fresh GUID, computed once in the constructor by GetShortId.
    /// </summary>
    private readonly string _id;
    /// <summary>
    /// Holds both ManagedLocalObject entries (objects of this side reachable from the other side)
    /// and ManagedRemoteObject entries (proxies for the other side's objects). Keys are compared
    /// with ObjectReferenceEqualityComparer rather than default equality.
    /// </summary>
    private readonly Dictionary<ObjectReference, ManagedObject> _managedObjects;
    /// <summary>
    /// Guards both _managedObjects and _keepAliveObjects.
    /// </summary>
    private readonly object _managedObjectsLock;
    /// <summary>
    /// Channel to the other side. It is used to create proxies, connect events, dispose remote
    /// objects, forward pass-through calls and route async callbacks back.
    /// </summary>
    private readonly IGenericInvocation _remoteInvocation;
    /// <summary>
    /// Strong references that stop objects registered through KeepAlive from being collected until
    /// AllowCollection removes them.
    /// </summary>
    private readonly List<object> _keepAliveObjects;
    private readonly Thread _collectorThread;
    private readonly AutoResetEvent _stopCollectEvent;
    private readonly GcOrdinator _gcOrdinator;
    /// <summary>
    /// Async calls this side started on the other side, keyed by the proxy's Id. They are completed
    /// by InvokeAsyncCallback and fed by InvokeAsyncProgress.
    /// </summary>
    private readonly Dictionary<Guid, RemoteProxies.AsyncResultRemoteProxy> _outgoingAsyncCalls;
    /// <summary>
    /// IAsyncResult values returned by begin methods run here, keyed by
    /// MethodReference.AsyncResultReference. AsyncEnd and AsyncCancel read them back.
    /// </summary>
    private readonly Dictionary<Guid, IAsyncResult> _incomingAsyncCalls;
    /// <summary>
    /// For async calls relayed through this table, records the invocation that asked for the relay
    /// so that callbacks and progress for that GUID are sent back to it.
    /// </summary>
    private readonly Dictionary<Guid, IGenericInvocation> _passThroughAsyncCalls;

    #endregion

    /// <summary>
    /// Every field is assigned before the collector thread starts, because that thread reads
    /// _managedObjects right away. The thread is a foreground thread, so the process keeps running
    /// until Dispose stops it.
    /// </summary>
    public ManagedObjectTable(IGenericInvocation remoteInvocation)
    {
        _id = GetShortId(Guid.NewGuid());
        var message = string.Format(
            CultureInfo.InvariantCulture,
            "New instance created in {0} CLR{1} with type defined in {2}.",
            AppDomain.CurrentDomain.FriendlyName,
            Environment.Version.Major,
            GetType().Assembly.GetName().Name);
        TraceMot(message);
        _remoteInvocation = remoteInvocation;
        _managedObjects = new Dictionary<ObjectReference, ManagedObject>(new ObjectReferenceEqualityComparer());
        _keepAliveObjects = new List<object>();
        _managedObjectsLock = new object();
        _gcOrdinator = new GcOrdinator();
        _outgoingAsyncCalls = new Dictionary<Guid, AsyncResultRemoteProxy>();
        _incomingAsyncCalls = new Dictionary<Guid, IAsyncResult>();
        _passThroughAsyncCalls = new Dictionary<Guid, IGenericInvocation>();

        _stopCollectEvent = new AutoResetEvent(false);
        // The collector thread copies the creating thread's UI culture and runs below normal
        // priority between its one-second waits.
        _collectorThread = new Thread(CollectUnreferencedProxies)
                               {
                                   IsBackground = false,
                                   Priority = ThreadPriority.BelowNormal,
                                   Name = "Proxy Garbage Collector",
                                   CurrentUICulture = Thread.CurrentThread.CurrentUICulture
                               };
        _collectorThread.Start();
    }

    #region Properties

    [SuppressMessage(
        "Microsoft.Performance", 
        "CA1811:AvoidUncalledPrivateCode", 
        Justification = "The source code is shared in other projects, and this property is used in other projects.")]
    public bool HasObjects
    {
        // True while the table holds at least one entry, local or remote.
        get { return _managedObjects.Count > 0; }
    }

    public IGenericInvocation LocalInvocation
    {
        // The table itself is the handler for calls coming in from the other side.
        get { return this; }
    }

    #endregion

    #region IGenericInvocation Members

    /// <summary>
    /// Forwarding must come before RemoveObject. ShortCutInvokeDispose looks the target up in
    /// _managedObjects and returns silently once the entry is gone, so reversing the order would
    /// skip the forward. For a local entry, RemoveObject only decrements the reference count.
    /// </summary>
    void IGenericInvocation.InvokeDispose(ObjectReference target)
    {
        ShortCutInvokeDispose(target);
        RemoveObject(target);
    }

    /// <summary>
    /// Entry point for every call from the other side, dispatched by method.MethodType. If the type
    /// matches no case, the result stays null and null is returned.
    /// </summary>
    InvokeResult IGenericInvocation.InvokeMethod(
        ObjectReference target, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers)
    {
        // For AsyncCallback and AsyncProgress, target.Id is an async call GUID rather than a table
        // key, so these are handled before any table lookup.
        if (method.MethodType == MethodType.AsyncCallback)
        {
            return InvokeAsyncCallback(target);
        }
        if (method.MethodType == MethodType.AsyncProgress)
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
                // An event aimed at an entry that has already been removed is dropped with an
                // empty result. Any other call on a missing target throws RemoteCallException
                // naming the interface type and the id.
                if (method.MethodType == MethodType.RaiseEvent)
                {
                    return new InvokeResult();
                }

                var type = TypeParser.GetType(target.ImplementedInterface);
                var methodName = string.IsNullOrEmpty(method.Interface)
                                     ? method.Name
                                     : method.Interface + "." + method.Name;
                var message = string.Format(
                    CultureInfo.InvariantCulture,
                    "Invoke method {0} lost target {1}[{2}].",
                    methodName,
                    type.FullName,
                    target.Id);
                throw new RemoteCallException(message);
            }
        }

        // short cut remote shortcut invocations. Start
        if (method.MethodType != MethodType.RaiseEvent)
        {
            var remoteProxy = targetObject.GetObject() as RemoteProxyBase;
            if (remoteProxy != null)
            {
                return ShortCutInvokeMethod(remoteProxy, method, parameterCarriers);
            }
        }

        // short cut remote shortcut invocations. End
        

        var parameters = new List<object>();
        // Each carrier becomes an argument at the same position. A null carrier becomes null. An
        // object reference becomes the existing or a newly created proxy, and a callback proxy is
        // turned into a delegate so reflection can pass it to a delegate-typed parameter. Any
        // other carrier is deserialised by value.
        if (parameterCarriers != null)
        {
            foreach (var carrier in parameterCarriers)
            {
                if (carrier == null)
                {
                    parameters.Add(null);
                }
                else if (carrier.IsObjectReference)
                {
                    var targetedObject = GetOrAddRemoteObject(carrier.ResolveObjectReference());
                    var callbackProxy = targetedObject as CallbackProxyBase;

                    parameters.Add(callbackProxy != null ? callbackProxy.CreateDelegate() : targetedObject);
                }
                else
                {
                    var value = ParameterCarrier.Resolve(carrier);
                    parameters.Add(value);
                }
            }
        }

        InvokeResult result = null;
        switch (method.MethodType)
        {
            case MethodType.SynchronousMethod:
                result = InvokeSynchroneousMethod(targetObject, method, parameters.ToArray());
                break;
            case MethodType.PropertyGet:
                result = InvokePropertyGet(targetObject, method);
                break;
            case MethodType.PropertySet:
                // A setter takes exactly one value. Zero or two carriers throw before any
                // reflection takes place.
                if (parameters.Count != 1)
                {
                    throw new ArgumentException(
                        "For MethodReferences of type PropertySet exactly 1 parameter must be passed in.",
                        "parameterCarriers");
                }
                result = InvokePropertySet(targetObject, method, parameters[0]);
                break;
            case MethodType.RaiseEvent:
                result = InvokeEvent(targetObject, method, parameters.ToArray());
                break;
            case MethodType.AsyncBegin:
                result = InvokeAsyncBeginMethod(targetObject, method, parameters.ToArray());
                break;
            case MethodType.AsyncEnd:
                result = InvokeAsyncEndMethod(targetObject, method);
                break;
            case MethodType.AsyncCancel:
                result = InvokeAsyncCancelMethod(targetObject, method);
                break;
            case MethodType.InvokeCallback:
                result = InvokeDelegate(targetObject, parameters.ToArray());
                break;
        }

        return result;
    }

    #endregion

    /// <summary>
    /// A cancel that belongs to a relayed call goes back to the invocation that started it.
    /// Otherwise the cancel method runs locally with the stored IAsyncResult as its single
    /// argument. That argument is null when the begin call is unknown or already ended. The two
    /// lookups take the lock separately.
    /// </summary>
    private InvokeResult InvokeAsyncCancelMethod(ManagedObject targetObject, MethodReference method)
    {
        IGenericInvocation generic = null;
        lock (_asyncCallsLock)
        {
            if (_passThroughAsyncCalls.ContainsKey(method.AsyncResultReference))
            {
                generic = _passThroughAsyncCalls[method.AsyncResultReference];
            }
        }

        if (generic != null)
        {
            return generic.InvokeMethod(targetObject.Reference, method, null);
        }

        IAsyncResult arg = null;
        lock (_asyncCallsLock)
        {
            if (_incomingAsyncCalls.ContainsKey(method.AsyncResultReference))
            {
                arg = _incomingAsyncCalls[method.AsyncResultReference];
            }
        }

        return InvokeSynchroneousMethod(targetObject, method, new[] { arg });
    }

    /// <summary>
    /// The reference Id names the async call. A relayed call forwards the progress unchanged. For
    /// an outgoing call, only the first carrier is resolved, and it is reported only if it is a
    /// ProgressInfo. Unknown ids and other payloads are ignored, and the result is always empty.
    /// </summary>
    private InvokeResult InvokeAsyncProgress(
        ObjectReference reference, IEnumerable<ParameterCarrier> parameterCarriers)
    {
        IGenericInvocation generic = null;
        lock (_asyncCallsLock)
        {
            if (_passThroughAsyncCalls.ContainsKey(reference.Id))
            {
                generic = _passThroughAsyncCalls[reference.Id];
            }
        }

        if (generic != null)
        {
            return generic.InvokeMethod(
                reference, new MethodReference(MethodType.AsyncProgress), parameterCarriers);
        }

        AsyncResultRemoteProxy asyncCall = null;
        lock (_asyncCallsLock)
        {
            if (_outgoingAsyncCalls.ContainsKey(reference.Id))
            {
                asyncCall = _outgoingAsyncCalls[reference.Id];
            }
        }

        if (asyncCall != null)
        {
            var carrier = parameterCarriers.FirstOrDefault();
            if (carrier != null)
            {
                var progress = ParameterCarrier.Resolve(carrier) as ProgressInfo;
                if (progress != null)
                {
                    asyncCall.ReportProgress(progress);
                }
            }
        }

        return new InvokeResult();
    }

    /// <summary>
    /// The IAsyncResult is taken out of the dictionary under the lock. A second AsyncEnd for the
    /// same id therefore passes null to the end method.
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

        return InvokeSynchroneousMethod(targetObject, method, new[] { asyncResult });
    }

    /// <summary>
    /// The outgoing entry is removed before it is completed. A repeated callback for the same GUID,
    /// or an unknown GUID, throws ArgumentException. Relayed entries are not removed here;
    /// PassThroughInvoke removes them on AsyncEnd.
    /// </summary>
    private InvokeResult InvokeAsyncCallback(ObjectReference reference)
    {
        IGenericInvocation generic = null;
        lock (_asyncCallsLock)
        {
            if (_passThroughAsyncCalls.ContainsKey(reference.Id))
            {
                generic = _passThroughAsyncCalls[reference.Id];
            }
        }

        if (generic != null)
        {
            return generic.InvokeMethod(
                reference, new MethodReference(MethodType.AsyncCallback), null);
        }

        AsyncResultRemoteProxy asyncCall = null;
        lock (_asyncCallsLock)
        {
            var id = reference.Id;
            if (_outgoingAsyncCalls.ContainsKey(id))
            {
                asyncCall = _outgoingAsyncCalls[id];
                _outgoingAsyncCalls.Remove(id);
            }
        }

        if (asyncCall == null)
        {
            throw new ArgumentException("Invalid guid used in remote async callback.");
        }

        asyncCall.SetCompleted(true);
        return new InvokeResult();
    }

    #region Methods

    /// <summary>
    /// The null check applies only to reference types, so a value-type argument is always
    /// registered. The object is registered under TInterface, and an already registered instance
    /// with the same interface is reused with its count increased.
    /// </summary>
    public ObjectReference AddLocalObject<TInterface>(TInterface localObject)
    {
        if (!typeof(TInterface).IsValueType && (((object)localObject) == null))
        {
            throw new ArgumentNullException("localObject");
        }

        var managedObject = AddLocalObject(localObject, typeof(TInterface));
        return managedObject.Reference;
    }

    /// <summary>
    /// Registers an object under a reference chosen by the caller. If the same instance (compared
    /// by reference, since both operands are object) is already under that reference, its count
    /// goes up. Any other entry under that reference, including a remote one, throws
    /// InvalidOperationException.
    /// </summary>
    public void AddLocalObject(object localObject, ObjectReference objectReference)
    {
        lock (_managedObjectsLock)
        {
            if (_managedObjects.ContainsKey(objectReference))
            {
                var managedLocalObject = _managedObjects[objectReference] as ManagedLocalObject;
                if (managedLocalObject != null)
                {
                    var managedLocalObjectValue = managedLocalObject.GetObject();
                    if (managedLocalObjectValue == localObject)
                    {
                        managedLocalObject.IncreaseReferenceCount();
                        return;
                    }
                }

                var message = string.Format(
                    CultureInfo.InvariantCulture,
                    "Could not add the specified local object, another managed object was already registered with same reference: {0}",
                    objectReference);
                throw new InvalidOperationException(message);
            }

            var managedObject = new ManagedLocalObject(localObject, objectReference);
            _managedObjects.Add(managedObject.Reference, managedObject);
        }
    }

    /// <summary>
    /// Both a missing reference and an object of the wrong type give default(TInterface). That is
    /// null for reference types and the zero value for value types, so callers cannot tell the two
    /// cases apart. A null object also fails the type test.
    /// </summary>
    public TInterface GetObject<TInterface>(ObjectReference objectReference)
    {
        lock (_managedObjectsLock)
        {
            if (false == _managedObjects.ContainsKey(objectReference))
            {
                return default(TInterface);
            }

            var o = _managedObjects[objectReference].GetObject();
            if (false == o is TInterface)
            {
                return default(TInterface);
            }

            return (TInterface)o;
        }
    }

    /// <summary>
    /// The copy is made under the lock. Later additions or removals do not show in the returned
    /// collection.
    /// </summary>
    public ReadOnlyCollection<ManagedObject> GetAllObjects()
    {
        lock (_managedObjectsLock)
        {
            var objects = new ReadOnlyCollection<ManagedObject>(_managedObjects.Values.ToList());
            return objects;
        }
    }

    /// <summary>
    /// List.Contains uses Equals, so a second KeepAlive of an equal object adds nothing. A single
    /// AllowCollection then releases it, however many KeepAlive calls were made.
    /// </summary>
    public void KeepAlive(object o)
    {
        lock (_managedObjectsLock)
        {
            if (false == _keepAliveObjects.Contains(o))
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
    /// Dictionary.Add throws ArgumentException if an async call with the same Id is already
    /// registered.
    /// </summary>
    public void AddAsyncCall(AsyncResultRemoteProxy asyncCall)
    {
        lock (_asyncCallsLock)
        {
            _outgoingAsyncCalls.Add(asyncCall.Id, asyncCall);
        }
    }

    /// <summary>
    /// An existing entry is returned as it is, local or remote, as long as GetObject still yields
    /// an object. An entry whose object is gone is replaced with a fresh proxy. Creation happens
    /// inside the lock, so concurrent callers for one reference get the same proxy.
    /// </summary>
    public object GetOrAddRemoteObject(ObjectReference reference)
    {
        object o;
        lock (_managedObjectsLock)
        {
            if (_managedObjects.ContainsKey(reference))
            {
                var it = _managedObjects[reference].GetObject();
                if (it != null)
                {
                    return it;
                }

                _managedObjects.Remove(reference);
            }

            o = RemoteProxyFactory.CreateRemoteProxy(reference, this, _remoteInvocation);
            var managedObject = new ManagedRemoteObject(reference, o);
            _managedObjects.Add(managedObject.Reference, managedObject);
        }

        return o;
    }

    /// <summary>
    /// A local entry stays in the table while its decremented count is above zero. For example,
    /// after two registrations of one object, the first RemoveObject leaves it in place. A remote
    /// entry is removed at once. Release runs outside the lock, and only when it reports done is
    /// the weak reference queued for forced collection. An unknown reference does nothing.
    /// </summary>
    [SuppressMessage(
        "Microsoft.Reliability",
        "CA2001:AvoidCallingProblematicMethods")]
    public void RemoveObject(ObjectReference reference)
    {
        ManagedObject removedObject = null;
        lock (_managedObjectsLock)
        {
            if (_managedObjects.ContainsKey(reference))
            {
                removedObject = _managedObjects[reference];

                var localProxy = removedObject as ManagedLocalObject;
                if (localProxy != null)
                {
                    var referenceCount = localProxy.DecreaseReferenceCount();
                    if (referenceCount > 0)
                    {
                        // cannot remove
                        return;
                    }
                }

                _managedObjects.Remove(reference);
            }
        }

        if (removedObject != null)
        {
            WeakReference weakReference;
            var done = removedObject.Release(out weakReference);
            if (done)
            {
                _gcOrdinator.RegisterObjectToCollect(weakReference);
            }
        }
    }

    /// <summary>
    /// Interfaces and delegates are passed by reference: they are registered as local objects, and
    /// only their ObjectReference travels. Every other type is serialised by value through
    /// ParameterCarrier.Create. A null reference-type argument gives a null carrier rather than a
    /// carrier holding null.
    /// </summary>
    public ParameterCarrier WrapArgument<TArgumentType>(TArgumentType argument)
    {
        ParameterCarrier carrier = null;
        if (!typeof(TArgumentType).IsValueType && (((object)argument) == null))
        {
            return null;
        }

        if (typeof(TArgumentType).IsInterface || typeof(Delegate).IsAssignableFrom(typeof(TArgumentType)))
        {
            var reference = AddLocalObject(argument);
            carrier = new ParameterCarrier(reference);
        }
        else
        {
            carrier = ParameterCarrier.Create(argument);
        }

        return carrier;
    }

    #endregion

    /// <summary>
    /// Dispose sets the stop event, then Join waits for any collection pass already running to
    /// finish. The event is closed only after the thread has exited, because that thread waits on
    /// it. The table is cleared after the collector has stopped.
    /// </summary>
    public void Dispose()
    {
        // Raises the collector thread from BelowNormal to Normal priority before the stop signal
        // and the Join.
        _collectorThread.Priority = ThreadPriority.Normal;

        TraceMot("Siganl CollectUnreferencedProxies thread to stop.");
        _stopCollectEvent.Set();
        _collectorThread.Join();
        TraceMot("After CollectUnreferencedProxies thread stoped.");
        _stopCollectEvent.Close();

        lock (_managedObjectsLock)
        {
            _managedObjects.Clear();
        }

        TraceMot("Disposed.");
    }

    /// <summary>
    /// Callback for Type.FindMembers; the criteria must be a MethodReference. A method matches on
    /// name, parameter count and exact parameter types. A null ParameterTypes matches only
    /// parameterless methods, while an empty list matches them through the count check.
    /// </summary>
    private static bool MethodMemberFilter(MemberInfo memberInfo, object filterCriteria)
    {
        var method = filterCriteria as MethodReference;
        if (method == null)
        {
            throw new ArgumentException("Invalid filter criteria.", "filterCriteria");
        }

        if (memberInfo.Name == method.Name)
        {
            var methodInfo = memberInfo as MethodInfo;
            if (methodInfo != null)
            {
                var parameterInfos = methodInfo.GetParameters();
                if (method.ParameterTypes == null)
                {
                    if (parameterInfos.Length == 0)
                    {
                        return true;
                    }
                }
                else if (parameterInfos.Length == method.ParameterTypes.Count)
                {
                    for (var i = 0; i < parameterInfos.Length; i++)
                    {
                        var requestedParameterType = TypeParser.GetType(method.ParameterTypes[i]);
                        // Ref and out parameters are compared by their element type. So requested
                        // types ["System.Int32", "System.String"] match Foo(int a, ref string b),
                        // because the declared String& is reduced to String.
                        if (requestedParameterType.HasElementType && requestedParameterType.IsByRef)
                        {
                            requestedParameterType = requestedParameterType.GetElementType();
                        }

                        var declaredParameterType = parameterInfos[i].ParameterType;
                        if (declaredParameterType.HasElementType && declaredParameterType.IsByRef)
                        {
                            declaredParameterType = declaredParameterType.GetElementType();
                        }

                        if (declaredParameterType != requestedParameterType)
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
    /// Properties match on name alone. Indexer overloads share one name, and callers reject any
    /// result that is not exactly one member.
    /// </summary>
    private static bool PropertyMemberFilter(MemberInfo memberInfo, object filterCriteria)
    {
        var method = filterCriteria as MethodReference;
        if (method == null)
        {
            throw new ArgumentException("Invalid filter criteria.", "filterCriteria");
        }

        if (memberInfo.Name == method.Name)
        {
            return true;
        }

        return false;
    }

    /// <summary>
    /// Packs an exception into ExceptionInfo so it travels back to the remote caller as a result
    /// instead of being thrown here.
    /// </summary>
    private static InvokeResult CreateInvokeResult(Exception exception)
    {
        var exceptionInfo = ExceptionInfo.Create(exception);
        var result = new InvokeResult(exceptionInfo);
        return result;
    }

    /// <summary>
    /// Only a proxy target raises the event, by name, with the unwrapped arguments. Any other
    /// target is ignored, and the result is always empty.
    /// </summary>
    private static InvokeResult InvokeEvent(
        ManagedObject target, MethodReference method, object[] parameters)
    {
        var remoteProxy = target.GetObject() as RemoteProxyBase;
        if (remoteProxy != null)
        {
            remoteProxy.RaiseEvent(method.Name, parameters);
        }

        return new InvokeResult();
    }

    /// <summary>
    /// Type.FindMembers on an interface does not return members of the interfaces it extends, so
    /// those interfaces are searched recursively. The first type in that order that yields any
    /// match wins. For example, with IB : IA and the member declared on IA, the search of IB finds
    /// nothing and the search of IA returns it. With no match anywhere, an empty array is returned.
    /// </summary>
    private static MemberInfo[] FindInterfaceMembers(
        Type interfaceType, MemberTypes memberType, BindingFlags bindingAttr, MemberFilter filter, object filterCriteria)
    {
        var memberInfos = interfaceType.FindMembers(memberType, bindingAttr, filter, filterCriteria);
        if (memberInfos.Length > 0)
        {
            return memberInfos;
        }

        var undeclaredInterfaces = interfaceType.GetInterfaces();
        foreach (var undelcaredInterface in undeclaredInterfaces)
        {
            memberInfos = FindInterfaceMembers(undelcaredInterface, memberType, bindingAttr, filter, filterCriteria);
            if (memberInfos.Length > 0)
            {
                return memberInfos;
            }
        }

        return new MemberInfo[] { };
    }

    [SuppressMessage(
        "Microsoft.Design", 
        "CA1031:DoNotCatchGeneralExceptionTypes", 
        Justification = "We have return any exception information to the remote invoker.")]
    private InvokeResult ConnectRemoteEvents(ManagedLocalObject target)
    {
        // Any exception from connecting events is returned in the result instead of being thrown
        // into the transport.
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
        // The "D" format groups the GUID as 8-4-4-4-12 hex digits, so the first 8 characters are
        // the whole first group without a hyphen.
        return id.ToString("D").Substring(0, 8);
    }

    private void TraceMot(string log)
    {
    }

    /// <summary>
    /// Lookup runs in three stages under one lock. A proxy that is already in the table is returned
    /// under its own reference without changing any count. Otherwise the table is scanned linearly
    /// for a local entry holding the same instance whose interface resolves to interfaceType, and
    /// that entry's count goes up. Only after both fail is a new local entry created.
    /// </summary>
    private ManagedObject AddLocalObject(object localObject, Type interfaceType)
    {
        lock (_managedObjectsLock)
        {
            ManagedObject managedObject;

            // try to find managed object by ObjectReference
            var remoteProxy = localObject as RemoteProxyBase;
            if (remoteProxy != null && _managedObjects.TryGetValue(remoteProxy.ObjectReference, out managedObject))
            {
                return managedObject;
            }

            // try to find managed object by local object & table object type
            foreach (var e in _managedObjects)
            {
                var localData = e.Value as ManagedLocalObject;
                if (localData != null && localData.LocalObject == localObject)
                {
                    bool match = true;
                    // If either side has no interface, the instance match alone counts. If
                    // Type.GetType cannot resolve the stored name, it returns null, the match
                    // fails, and a separate entry is created.
                    if (interfaceType != null && localData.Reference.ImplementedInterface != null)
                    {
                        var type = Type.GetType(localData.Reference.ImplementedInterface);
                        match = type == interfaceType;
                    }

                    if (match)
                    {
                        localData.IncreaseReferenceCount();

                        return localData;
                    }
                }
            }

            // create new managed object
            managedObject = new ManagedLocalObject(localObject, interfaceType);
            _managedObjects.Add(managedObject.Reference, managedObject);
            return managedObject;
        }
    }

    /// <summary>
    /// Reflection writes ref and out values back into the argument array, so after the call
    /// parameterValues holds them. They are collected in declaration order. For Foo(int a, out
    /// string b, ref int c), the output list is [b, c]. With no by-ref parameters, the list stays
    /// null.
    /// </summary>
    private InvokeResult CreateInvokeResult(
        object returnValue, Type returnType, ParameterInfo[] parameterInfos, object[] parameterValues)
    {
        var returnParameter = CreateParameterCarrier(returnValue, returnType);

        List<ParameterCarrier> outputParameters = null;
        if (parameterInfos != null && parameterValues != null)
        {
            for (var i = 0; i < parameterInfos.Length; i++)
            {
                if (parameterInfos[i].ParameterType.IsByRef && parameterInfos[i].ParameterType.HasElementType)
                {
                    if (outputParameters == null)
                    {
                        outputParameters = new List<ParameterCarrier>();
                    }
                    
                    outputParameters.Add(
                        CreateParameterCarrier(parameterValues[i], parameterInfos[i].ParameterType.GetElementType()));
                }
            }
        }

        var result = new InvokeResult(returnParameter, outputParameters);
        return result;
    }

    /// <summary>
    /// Tells a WPF element by the name of its type, so that values are also carried where WPF is
    /// missing (Mono).
    /// </summary>
    private static bool IsUIElement(object value)
    {
        for (var type = value.GetType(); type != null; type = type.BaseType)
        {
            if (type.FullName == "System.Windows.UIElement")
            {
                return true;
            }
        }

        return false;
    }

    /// <summary>
    /// The choice depends on the declared type first and the runtime value second. Interface-typed
    /// values are passed by reference. KeyValuePair is split up recursively. A WinForms Control or
    /// a WPF UIElement is registered under IUiControl and passed by reference. Everything else is
    /// serialised by value. A null value always gives a null carrier.
    /// </summary>
    private ParameterCarrier CreateParameterCarrier(object parameterValue, Type parameterType)
    {
        ParameterCarrier parameterCarrier = null;
        if (parameterValue != null)
        {
            if (parameterType.IsInterface)
            {
                var managedObject = AddLocalObject(parameterValue, parameterType);
                parameterCarrier = new ParameterCarrier(managedObject.Reference);
            }
            else if (parameterType.IsGenericType
                     && parameterType.GetGenericTypeDefinition() == typeof(KeyValuePair<,>))
            {
                // The pair's assembly-qualified type name is stored for the other side, and key
                // and value are each converted through their declared property types. For
                // KeyValuePair<string, IFoo>, the key travels by value and the value by reference.
                var keyValuePairCarrier = new KeyValuePairCarrier { KeyValuePairType = parameterType.AssemblyQualifiedName };

                var getKey = parameterType.GetProperty("Key");
                var key = getKey.GetGetMethod().Invoke(parameterValue, null);
                keyValuePairCarrier.Key = CreateParameterCarrier(key, getKey.PropertyType);

                var getValue = parameterType.GetProperty("Value");
                var value = getValue.GetGetMethod().Invoke(parameterValue, null);
                keyValuePairCarrier.Value = CreateParameterCarrier(value, getValue.PropertyType);

                parameterCarrier = ParameterCarrier.Create(keyValuePairCarrier);
            }
            else if (parameterValue is System.Windows.Forms.Control || IsUIElement(parameterValue))
            {
                var managedObject = AddLocalObject(parameterValue, typeof(IUiControl));
                parameterCarrier = new ParameterCarrier(managedObject.Reference);
            }
            else
            {
                parameterCarrier = ParameterCarrier.Create(parameterValue);
            }
        }

        return parameterCarrier;
    }

    /// <summary>
    /// Runs a begin method and stores its IAsyncResult under AsyncResultReference for the later
    /// AsyncEnd or AsyncCancel. Any exception from the invoke, including a duplicate
    /// AsyncResultReference rejected by Dictionary.Add, comes back as an error result. A begin
    /// method that cannot be found still throws.
    /// </summary>
    [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Right")]
    private InvokeResult InvokeAsyncBeginMethod(
        ManagedObject target, MethodReference method, object[] parameters)
    {
        // Replace the delegate parameter AsyncCallback in the remote call with a local one
        var asyncCallbackInterceptor = new Fdt.ClrExtension.Common.ObjectManagement.AsyncCallbackInterceptor(
            this, _remoteInvocation, method.AsyncResultReference);
        // Assumes ParameterTypes is set and lines up index by index with the parameters array.
        // Each callback slot is replaced with an interceptor delegate bound to this call's GUID,
        // so completion and progress are sent back over _remoteInvocation instead of the unusable
        // remote delegate.
        for (var index = 0; index < method.ParameterTypes.Count; index++)
        {
            var parameter = TypeParser.GetType(method.ParameterTypes[index]);
            if (parameter == typeof(AsyncCallback))
            {
                parameters[index] = asyncCallbackInterceptor.GetAsyncCallback();
            }
            if (parameter == typeof(ProgressCallback))
            {
                parameters[index] = asyncCallbackInterceptor.GetProgressCallback();
            }

            if (parameter.IsGenericType && parameter.GetGenericTypeDefinition() == typeof(ProgressCallback<>))
            {
                parameters[index] = asyncCallbackInterceptor.GetProgressCallback(parameter.GetGenericArguments()[0]);
            }
        }

        // A non-empty method.Interface chooses the interface to search, which allows calls to
        // explicitly implemented members. Otherwise the target's registered interface is used.
        var type = string.IsNullOrEmpty(method.Interface)
                       ? TypeParser.GetType(target.Reference.ImplementedInterface)
                       : TypeParser.GetType(method.Interface);

        var members = FindInterfaceMembers(
            type, MemberTypes.Method, BindingFlags.Public | BindingFlags.Instance, MethodMemberFilter, method);
        // Exactly one match is required. No match and an ambiguous match both throw.
        if (members.Length == 1 && members[0] is MethodInfo)
        {
            var methodInfo = (MethodInfo)members[0];
            var o = target.GetObject();
            try
            {
                // A begin method that returns something other than an IAsyncResult is treated the
                // same as one that returns null.
                var returnValue = methodInfo.Invoke(o, parameters) as IAsyncResult;
                if (returnValue == null)
                {
                    var message = string.Format(
                        CultureInfo.InvariantCulture,
                        "The call to the asynchronous begin method {0} returned NULL.",
                        methodInfo.Name);
                    return CreateInvokeResult(new InvalidOperationException(message));
                }

                lock (_asyncCallsLock)
                {
                    _incomingAsyncCalls.Add(method.AsyncResultReference, returnValue);
                }
            }
            catch (Exception exception)
            {
                return CreateInvokeResult(exception);
            }
        }
        else
        {
            throw new InvalidOperationException("The method to be invoked could not be found.");
        }

        return new InvokeResult();
    }

    /// <summary>
    /// Only TargetInvocationException is turned into a result, unwrapped to the getter's own
    /// exception. Other reflection failures propagate to the caller. The value is converted using
    /// the declared property type, so an interface-typed property is returned by reference.
    /// </summary>
    private InvokeResult InvokePropertyGet(ManagedObject target, MethodReference method)
    {
        var type = string.IsNullOrEmpty(method.Interface)
                       ? TypeParser.GetType(target.Reference.ImplementedInterface)
                       : TypeParser.GetType(method.Interface);

        var members = FindInterfaceMembers(
            type, MemberTypes.Property, BindingFlags.Public | BindingFlags.Instance, PropertyMemberFilter, method);
        if (members.Length == 1 && members[0] is PropertyInfo)
        {
            var propertyInfo = (PropertyInfo)members[0];
            var propertyType = propertyInfo.PropertyType;
            var getMethodInfo = propertyInfo.GetGetMethod();
            var getMethodInfoTarget = target.GetObject();
            object returnValue = null;
            Exception ex = null;
            try
            {
                returnValue = getMethodInfo.Invoke(getMethodInfoTarget, null);
            }
            catch (TargetInvocationException exception)
            {
                ex = exception.InnerException ?? exception;
            }

            var result = ex == null
                             ? CreateInvokeResult(returnValue, propertyType, null, null)
                             : CreateInvokeResult(ex);
            return result;
        }

        throw new InvalidOperationException("The property to be invoked could not be found.");
    }

    /// <summary>
    /// The property is looked up only on the target's ImplementedInterface; method.Interface is not
    /// consulted here. The setter's invoke returns null, so a successful result carries a null
    /// return value.
    /// </summary>
    private InvokeResult InvokePropertySet(ManagedObject target, MethodReference method, object value)
    {
        var type = TypeParser.GetType(target.Reference.ImplementedInterface);

        var members = FindInterfaceMembers(
            type, MemberTypes.Property, BindingFlags.Public | BindingFlags.Instance, PropertyMemberFilter, method);
        if (members.Length == 1 && members[0] is PropertyInfo)
        {
            var propertyInfo = (PropertyInfo)members[0];
            var propertyType = propertyInfo.PropertyType;
            var getMethodInfo = propertyInfo.GetSetMethod();
            var getMethodInfoTarget = target.GetObject();
            object returnValue = null;
            Exception ex = null;
            try
            {
                returnValue = getMethodInfo.Invoke(getMethodInfoTarget, new[] { value });
            }
            catch (TargetInvocationException exception)
            {
                ex = exception.InnerException ?? exception;
            }

            var result = ex == null
                             ? CreateInvokeResult(returnValue, propertyType, null, null)
                             : CreateInvokeResult(ex);
            return result;
        }

        throw new InvalidOperationException("The method to be invoked could not be found.");
    }

    /// <summary>
    /// The target must be a ManagedLocalObject, otherwise the cast throws InvalidCastException.
    /// Names starting with "#" select built-in operations before any reflection lookup. After the
    /// invoke, the parameters array holds the ref and out values that CreateInvokeResult sends
    /// back.
    /// </summary>
    private InvokeResult InvokeSynchroneousMethod(
        ManagedObject target, MethodReference method, object[] parameters)
    {
        var targetObject = (ManagedLocalObject)target;

        // trigger framework specific behavior here
        switch (method.Name)
        {
            case "#GetControlSize":
                return InvokeGetControlSizeMethod(target);
            case "#ConnectRemoteEvents":
                return ConnectRemoteEvents(targetObject);
        }

        var type = string.IsNullOrEmpty(method.Interface)
                       ? TypeParser.GetType(target.Reference.ImplementedInterface)
                       : TypeParser.GetType(method.Interface);

        var members = FindInterfaceMembers(
            type, MemberTypes.Method, BindingFlags.Public | BindingFlags.Instance, MethodMemberFilter, method);
        if (members.Length == 1 && members[0] is MethodInfo)
        {
            var methodInfo = (MethodInfo)members[0];
            var returnType = methodInfo.ReturnType;
            var methodInfoTarget = target.GetObject();
            object returnValue = null;
            Exception ex = null;
            try
            {
                returnValue = methodInfo.Invoke(methodInfoTarget, parameters);
            }
            catch (TargetInvocationException exception)
            {
                ex = exception.InnerException ?? exception;
            }

            var result = ex == null
                             ? this.CreateInvokeResult(returnValue, returnType, methodInfo.GetParameters(), parameters)
                             : CreateInvokeResult(ex);
            return result;
        }

        throw new InvalidOperationException("The method to be invoked could not be found.");
    }

    /// <summary>
    /// The size is tried from several sources and the first positive one wins. A WinForms control
    /// uses PreferredSize, or its current Size. A WPF element is measured without limits and its
    /// DesiredSize is truncated, so 120.7 x 40.2 gives 120 x 40. A UserControl falls back to its
    /// explicit Width and Height when both are set and positive. Otherwise Size.Empty is returned.
    /// </summary>
    [SuppressMessage("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")]
    private InvokeResult InvokeGetControlSizeMethod(ManagedObject target)
    {
        var returnValue = Size.Empty;
        var methodInfoTarget = target.GetObject();
        if (methodInfoTarget != null)
        {
            var control = methodInfoTarget as System.Windows.Forms.Control;
            if (control != null)
            {
                if (control.PreferredSize.Height > 0 && control.PreferredSize.Width > 0)
                {
                    returnValue = control.PreferredSize;
                }
                else
                {
                    returnValue = control.Size;
                }
            }
            else if (methodInfoTarget is UIElement)
            {
                var element = (UIElement)methodInfoTarget;
                element.Measure(
                    new System.Windows.Size(
                        double.PositiveInfinity,
                        double.PositiveInfinity));
                if (element.DesiredSize.Height > 0
                    && element.DesiredSize.Width > 0)
                {
                    var size = element.DesiredSize;
                    returnValue = new Size((int)size.Width, (int)size.Height);
                }
                else if (element is UserControl)
                {
                    var userControl = (UserControl)element;
                    if (!double.IsNaN(userControl.Width) && !double.IsNaN(userControl.Height)
                        && userControl.Width > 0 && userControl.Height > 0)
                    {
                        var x = (int)userControl.Width;
                        var y = (int)userControl.Height;
                        returnValue = new Size(x, y);
                    }
                }
            }
        }

        return this.CreateInvokeResult(returnValue, typeof(Size), null, null);
    }

    /// <summary>
    /// The call is forwarded to the table that owns the proxy. That table's remote channel must
    /// accept pass-through, otherwise RemoteCallException is thrown. The proxy's own reference is
    /// passed, along with this table's channel so that async callbacks can find their way back.
    /// This table's result handler processes the relayed result before its InvokeResult is
    /// returned.
    /// </summary>
    private InvokeResult ShortCutInvokeMethod(
        RemoteProxyBase remoteProxy, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers)
    {
        var passThroughProvider = remoteProxy.ManagedObjectTable as IPassThroughInvoker;
        if (passThroughProvider == null)
        {
            throw new RemoteCallException("RemoteInvocation does not implement IPassThroughInvoker");
        }

        var passThroughResult = passThroughProvider.PassThroughInvoke(
            remoteProxy.ObjectReference, method, parameterCarriers, _remoteInvocation);

        var resultHandler = new PassThroughResultHandler(this);
        resultHandler.Hanlde(passThroughResult);

        return passThroughResult.Result;
    }

    /// <summary>
    /// The lookup happens under the lock, and the forward happens outside it. A missing entry, or
    /// an entry whose object is not a proxy, does nothing. A proxy's disposal is passed to the
    /// table that owns it, which disposes the object on its own remote side.
    /// </summary>
    private void ShortCutInvokeDispose(ObjectReference target)
    {
        ManagedObject targetObject;
        lock (_managedObjectsLock)
        {
            if (!_managedObjects.TryGetValue(target, out targetObject))
            {
                return;
            }
        }

        var remoteProxy = targetObject.GetObject() as RemoteProxyBase;
        if (remoteProxy != null)
        {
            var passThroughProvider = remoteProxy.ManagedObjectTable as IPassThroughInvoker;
            if (passThroughProvider == null)
            {
                throw new RemoteCallException("RemoteInvocation does not implement IPassThroughInvoker");
            }

            passThroughProvider.PassThroughDispose(remoteProxy.ObjectReference);
        }
    }

    /// <summary>
    /// The target must hold a delegate. Exceptions thrown inside the delegate are unwrapped and
    /// returned as a result. Argument mismatches raised by DynamicInvoke itself propagate. Ref and
    /// out values written back into parameters are returned through CreateInvokeResult.
    /// </summary>
    private InvokeResult InvokeDelegate(ManagedObject target, object[] parameters)
    {
        if (target == null)
        {
            throw new ArgumentNullException("target");
        }

        var o = target.GetObject();

        var @delegate = o as Delegate;
        if (@delegate == null)
        {
            throw new ArgumentException("Target must be a delegate.", "target");
        }

        object returnValue = null;
        Exception exception = null;

        try
        {
            returnValue = @delegate.DynamicInvoke(parameters);
        }
        catch (TargetInvocationException exc)
        {
            exception = exc.InnerException ?? exc;
        }

        var result = exception == null
                         ? this.CreateInvokeResult(
                             returnValue, @delegate.Method.ReturnType, @delegate.Method.GetParameters(), parameters)
                         : CreateInvokeResult(exception);
        return result;
    }

    private void CollectUnreferencedProxies()
    {
        TraceMot("New CollectUnreferencedProxies thread started.");

        // WaitOne returns false on timeout, which runs a pass, and true once Dispose signals,
        // which ends the loop. So a pass already under way always finishes before the thread
        // exits.
        while (!_stopCollectEvent.WaitOne(ProxyCollectionSpan, true))
        {
            var proxyObjects = GetUnreferencedProxies();
            DeleteUnreferencedProxies(proxyObjects);
        }

        TraceMot("CollectUnreferencedProxies thread stopped.");
    }

    private IEnumerable<ManagedObject> GetUnreferencedProxies()
    {
        IEnumerable<ManagedObject> proxyObjects;
        lock (_managedObjectsLock)
        {
            // Takes a snapshot of the remote entries under the lock, so each one can then be
            // checked and released without holding the lock for the whole pass.
            proxyObjects = _managedObjects.Values
                .Where(it => it is ManagedRemoteObject)
                .ToList();
        }

        return proxyObjects;
    }

    private void DeleteUnreferencedProxies(IEnumerable<ManagedObject> unreferencedProxies)
    {
        // The cast is valid because GetUnreferencedProxies returns only ManagedRemoteObject
        // entries.
        foreach (ManagedRemoteObject proxy in unreferencedProxies)
        {
            CollectManagedRemoteObject(proxy);
        }
    }

    /// <summary>
    /// IsAlive is checked first without the lock so that live proxies are skipped cheaply. It is
    /// checked again under the lock, and the entry must still be this exact instance, because
    /// GetOrAddRemoteObject may have replaced it in the meantime. Only then is the entry removed.
    /// Release and remote disposal run outside the lock.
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
        var completed = proxy.Release(out weakReference);
        // Releasing a remote entry is expected to report false. A true result would call for the
        // forced-collection path that RemoveObject uses, which this method does not provide.
        if (completed)
        {
            throw new NotSupportedException("Rule of force GC changed, the implementation have to be updated.");
        }

        // Failures of the remote dispose are swallowed. An exception escaping here would end the
        // collector loop for every later pass.
        try
        {
            _remoteInvocation.InvokeDispose(proxy.Reference);
        }
        catch (Exception)
        {
        }
    }

    /// <summary>
    /// Called by another table on the table that owns a proxy. The callback channel is recorded
    /// before an AsyncBegin is forwarded, so callbacks and progress that arrive during the call
    /// already find it. The entry is removed after AsyncEnd. A duplicate AsyncResultReference makes
    /// Dictionary.Add throw.
    /// </summary>
    PassThroughResult IPassThroughInvoker.PassThroughInvoke(
       ObjectReference objectReference,
        MethodReference method,
        IEnumerable<ParameterCarrier> parameterCarriers,
        IGenericInvocation callbackInvocation)
    {
        if (method.MethodType == MethodType.AsyncBegin)
        {
            lock (_asyncCallsLock)
            {
                _passThroughAsyncCalls.Add(method.AsyncResultReference, callbackInvocation);
            }
        }

        var invokeResult = _remoteInvocation.InvokeMethod(objectReference, method, parameterCarriers);

        var resultBuilder = new PassThroughResultBuilder(this);
        var passThroughResult = resultBuilder.Build(invokeResult);

        if (method.MethodType == MethodType.AsyncEnd)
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
        // Forwards the disposal as it is, without touching this table's own entries.
        _remoteInvocation.InvokeDispose(objectReference);
    }

    /// <summary>
    /// Holds weak references to released objects. While any of them is alive, a single thread-pool
    /// worker forces a collection every five seconds, up to the oldest generation among them. The
    /// worker exits once the list is empty, and _bgThreadRunning makes sure only one worker runs at
    /// a time.
    /// </summary>
    private class GcOrdinator
    {
        private readonly object _objectsLock;
        private readonly List<WeakReference> _objectsToCollect;
        private bool _bgThreadRunning;

        public GcOrdinator()
        {
            _objectsToCollect = new List<WeakReference>();
            _objectsLock = new object();
            _bgThreadRunning = false;
        }

        public void RegisterObjectToCollect(WeakReference weakReference)
        {
            if (weakReference == null)
            {
                throw new ArgumentNullException("weakReference");
            }

            // A reference that is already dead needs no collection, so it is neither added nor
            // allowed to start a worker.
            if (!weakReference.IsAlive)
            {
                return;
            }

            // Adding the reference and checking the flag share the lock that the worker uses to
            // test for an empty list and clear the flag. A reference added while the worker is
            // exiting is therefore either seen by that worker or starts a new one.
            lock (_objectsLock)
            {
                _objectsToCollect.Add(weakReference);
                if (!_bgThreadRunning)
                {
                    TraceLine("Start new GC ordinator thread.");
                    ThreadPool.QueueUserWorkItem(GcThread);
                    _bgThreadRunning = true;
                }
            }
        }

        /// <summary>
        /// Null and dead references count as generation 0. Otherwise the object's current GC
        /// generation is returned.
        /// </summary>
        private static int GetGeneration(WeakReference wref)
        {
            if (wref == null)
            {
                return 0;
            }

            var obj = wref.Target;
            if (obj == null)
            {
                return 0;
            }

            return GC.GetGeneration(obj);
        }

        /// <summary>
        /// Before each forced collection, dead references are removed. The worker stops once none
        /// remain. If an exception is traced, the loop retries at once without the five-second
        /// wait.
        /// </summary>
        private void GcThread(object state)
        {
            // Good side effect -easy to debug while you wait:
            Thread.Sleep(100);
            while (true)
            {
                try
                {
                    // Remove dead references:
                    ClearCollectedReferences();

                    // Find oldest object:
                    var oldGeneration = 0;
                    lock (_objectsLock)
                    {
                        if (_objectsToCollect.Count == 0)
                        {
                            TraceLine("There is no alive object, GC ordinator thread will stop.");
                            _bgThreadRunning = false;
                            break;
                        }

                        // Collecting up to the highest generation present reaches every listed
                        // object. For example, if the objects sit in generations 0 and 2, the
                        // collection covers 0 through 2.
                        oldGeneration = _objectsToCollect.Select(GetGeneration).Max();
                    }

                    // Force GC:
                    ForceGc(oldGeneration);

                    // Wait before looping
                    Thread.Sleep(5000);
                }
                catch (Exception exception)
                {
                    TraceLine(
                        "Got exception in the GC thread of {0}: {1}", typeof(ManagedObjectTable).Name, exception.ToString());
                }
            }
        }

        private void ClearCollectedReferences()
        {
            lock (_objectsLock)
            {
                var i = 0;
                // The index advances only when nothing was removed, because RemoveAt shifts the
                // next element into the current slot.
                while (i < _objectsToCollect.Count)
                {
                    if (!_objectsToCollect[i].IsAlive)
                    {
                        TraceLine("Object at index {0} not alive, removed from the list.", i);
                        _objectsToCollect.RemoveAt(i);
                    }
                    else
                    {
                        ++i;
                    }
                }
            }
        }

        [SuppressMessage(
            "Microsoft.Reliability",
            "CA2001:AvoidCallingProblematicMethods",
            MessageId = "System.GC.Collect")]
        private void ForceGc(int maxGeneration)
        {
            TraceLine("Start forced GC with generation {0}.", maxGeneration);
            // The collection runs twice, with a wait for pending finalizers in between. Objects
            // whose finalizers ran during the wait are reclaimed by the second collection.
            GC.Collect(maxGeneration, GCCollectionMode.Forced);
            GC.WaitForPendingFinalizers();
            GC.Collect(maxGeneration, GCCollectionMode.Forced);
        }

        private void TraceLine(string format, params object[] args)
        {
        }
    }
}
}
