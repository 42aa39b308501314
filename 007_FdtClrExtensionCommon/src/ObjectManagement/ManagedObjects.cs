using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Reflection.Emit;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm;
using Fdt.Dtm.Ui;
using Fdt.Frame.Ui;

namespace Fdt.ClrExtension.Common.ObjectManagement
{
    /// <summary>
    /// Sends completion and progress notifications of a local asynchronous call to the remote side.
    /// The remote object is addressed by the Guid of its async result.
    /// </summary>
    internal class AsyncCallbackInterceptor
    {
        // reference to table containing all managed objects 
        private readonly ManagedObjectTable _managedObjectTable;

        // reference to remote invocation object
        private readonly IGenericInvocation _remoteInvocation;

        // reference to the async result (or its descendants) object
        private readonly Guid _asyncResultReference;

        public AsyncCallbackInterceptor(ManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation,
            Guid id)
        {
            _managedObjectTable = managedObjectTable;
            _remoteInvocation = remoteInvocation;
            _asyncResultReference = id;
        }

        public AsyncCallback GetAsyncCallback()
        {
            return AsyncCallback;
        }

        public Delegate GetProgressCallback()
        {
            return new ProgressCallback(ProgressCallback);
        }

        /// <summary>
        /// The carrier type has to be closed over the progress info type at runtime, because
        /// ProgressCallback&lt;T&gt; can only be built for a type known at compile time.
        /// </summary>
        public Delegate GetProgressCallback(Type progressInfoType)
        {
            var type = typeof (ProgressCallbackImpl<>).MakeGenericType(progressInfoType);
            var progressCbObject = (ProgressCallbackImpl) Activator.CreateInstance(type);

            // Each call creates its own ProgressCallbackImpl instance, so every delegate carries
            // its own id and invocation.
            return progressCbObject.GetDelegate(_asyncResultReference, _remoteInvocation);
        }

        private void ProgressCallback(ProgressInfo progressInfo, object asyncState)
        {
            var methodRef = new MethodReference(MethodType.AsyncProgress, null);
            var objectRef = new ObjectReference(_asyncResultReference, typeof (IAsyncResult).AssemblyQualifiedName);
            var parameterCarrier = ParameterCarrier.Create(progressInfo);

            _remoteInvocation.InvokeMethod(objectRef, methodRef, new[] {parameterCarrier});
        }

        private void AsyncCallback(IAsyncResult asyncResult)
        {
            // The remote side is told only that the call has completed; no IAsyncResult data is
            // sent with it.
            if (asyncResult == null)
            {
                throw new ArgumentNullException("asyncResult");
            }

            var methodRef = new MethodReference(MethodType.AsyncCallback, null);

            var objectRef = new ObjectReference(_asyncResultReference, typeof (IAsyncResult).AssemblyQualifiedName);

            _remoteInvocation.InvokeMethod(objectRef, methodRef, null);
        }

        private abstract class ProgressCallbackImpl
        {
            public abstract Delegate GetDelegate(Guid asyncInvokeId, IGenericInvocation remoteInvocation);
        }

        private class ProgressCallbackImpl<TProgressInfo> : ProgressCallbackImpl
        {
            private Guid _asyncInvokeId;
            private IGenericInvocation _remoteInvocation;

            public override Delegate GetDelegate(Guid asyncInvokeId, IGenericInvocation remoteInvocation)
            {
                _asyncInvokeId = asyncInvokeId;
                _remoteInvocation = remoteInvocation;

                return new ProgressCallback<TProgressInfo>(ProgressCallback);
            }

            private void ProgressCallback(ProgressInfo<TProgressInfo> progressInfo, object asyncState)
            {
                var methodRef = new MethodReference(MethodType.AsyncProgress, null);
                var objectRef = new ObjectReference(_asyncInvokeId, typeof (IAsyncResult).AssemblyQualifiedName);
                var parameterCarrier = ParameterCarrier.Create(progressInfo);

                _remoteInvocation.InvokeMethod(objectRef, methodRef, new[] {parameterCarrier});
            }
        }
    }

    internal abstract class ManagedObject
    {
        protected ManagedObject(Type interfaceType)
        {
            Reference = new ObjectReference(interfaceType);
        }

        /// <summary>
        /// Constructor for proxies.
        /// </summary>
        /// <param name="objectReference">The object reference used for this proxy.</param>
        protected ManagedObject(ObjectReference objectReference)
        {
            Reference = objectReference;
        }

        public ObjectReference Reference { get; private set; }

        public abstract object GetObject();

        /// <summary>
        /// By default a managed object holds nothing to release, so the target is null and the
        /// result is false.
        /// </summary>
        public virtual bool Release(out WeakReference target)
        {
            target = null;
            return false;
        }
    }

    internal class ManagedLocalObject : ManagedObject
    {
        private readonly Type _interfaceType;
        private readonly Dictionary<EventInfo, Delegate> _eventHandlers;
        private IGenericInvocation _remoteInvocation;
        /// <summary>
        /// The count starts at 1 because creating the object counts as the first reference.
        /// </summary>
        private int _referenceCounter = 1;
        /// <summary>
        /// Creates a reference across a remote connection for the specified <see cref="localObject"/>.
        /// </summary>
        /// <param name="localObject">The local object to create the reference for.</param>
        /// <param name="interfaceType">The type of the interface for the localObject that is intended to be exposed on remote site.</param>
        public ManagedLocalObject(object localObject, Type interfaceType)
            : base(interfaceType)
        {
            _eventHandlers = new Dictionary<EventInfo, Delegate>();

            LocalObject = localObject;
            _interfaceType = interfaceType;
        }

        public ManagedLocalObject(object localObject, ObjectReference reference)
            : base(reference)
        {
            _eventHandlers = new Dictionary<EventInfo, Delegate>();

            LocalObject = localObject;
            _interfaceType = TypeParser.GetType(reference.ImplementedInterface);
        }

        public object LocalObject { get; private set; }

        public int IncreaseReferenceCount()
        {
            return ++_referenceCounter;
        }

        public int DecreaseReferenceCount()
        {
            // A count that has already reached zero cannot be decreased again; the call throws
            // instead of going negative.
            if (_referenceCounter <= 0)
            {
                throw new InvalidOperationException("The reference counter could not be decreased to less than zero.");
            }

            return --_referenceCounter;
        }

        public void ConnectEvents(IGenericInvocation remoteInvocation)
        {
            // Events are wired only on the first call; later calls with another invocation object
            // are ignored, and the first object keeps receiving all events.
            if (_remoteInvocation == null)
            {
                _remoteInvocation = remoteInvocation;
                ConnectEvents(_interfaceType);
            }
        }

        public override object GetObject()
        {
            return LocalObject;
        }

        public override string ToString()
        {
            if (LocalObject != null)
            {
                return string.Format(CultureInfo.InvariantCulture, "Local Object of type {0}",
                    LocalObject.GetType().FullName);
            }

            return string.Format(CultureInfo.InvariantCulture, "Local Object (null)");
        }

        public override bool Release(out WeakReference target)
        {
            // Only these three kinds of object are reported back through a weak reference. All
            // other objects get a null target and a false return.
            var isLocalDtm = LocalObject is IDtm || LocalObject is IDtmUiFunction || LocalObject is IDtmInfoBuilder;

            target = isLocalDtm ? new WeakReference(LocalObject) : null;

            // Handlers are detached before disposal and before LocalObject is cleared, because
            // RemoveEventHandler still needs the live instance.
            DisconnectEvents();
            DisposeLocalObject();

            return isLocalDtm;
        }

        /// <summary>
        /// Connect all event handlers for the specified interface type using reflection.
        /// </summary>
        /// <param name="interfaceType"></param>
        private void ConnectEvents(Type interfaceType)
        {
            // retrieve all events of this interface
            var events = interfaceType.GetEvents();

            foreach (var eventInfo in events)
            {
                // an event reached through more than one inherited interface is connected once
                if (_eventHandlers.ContainsKey(eventInfo))
                {
                    continue;
                }

                // find the event handler type for this event ...
                var typeEvent = eventInfo.EventHandlerType;

                // ... and get the invoke method of the event handler type
                var invokeEvent = typeEvent.GetMethod("Invoke");

                var listParameter = new List<Type>();

                // ... first parameter must be type of local instance
                listParameter.Add(GetType());

                // ... add all parameter types of the invoke event handler
                foreach (var typeParam in invokeEvent.GetParameters())
                {
                    listParameter.Add(typeParam.ParameterType);
                }

                // The dynamic method takes this ManagedLocalObject as argument 0, so
                // CreateDelegate(typeEvent, this) can close over it and the result matches the
                // event's own signature. Owning it by GetType() places it in this class's scope,
                // which lets the emitted code call the private EventHandler.
                var dynamicMethod = new DynamicMethod(string.Empty, invokeEvent.ReturnType,
                    listParameter.ToArray(), GetType());

                // now remove the first entry (this) as we need it later for the
                // signature of the object[]
                listParameter.RemoveAt(0);

                var ilGen = dynamicMethod.GetILGenerator();

                // Local 0 holds the event name and local 1 the boxed argument array. Local 2 is
                // declared, but no emitted instruction reads or writes it.
                ilGen.DeclareLocal(typeof (string));
                ilGen.DeclareLocal(typeof (object[]));
                ilGen.DeclareLocal(typeof (object));
                
                // do not box when no parameters are available
                if (listParameter.Count > 0)
                {
                    // push the number of parameters onto the stack ...
                    ilGen.Emit(OpCodes.Ldc_I4, listParameter.Count);
                    // ... and create an array of objects
                    ilGen.Emit(OpCodes.Newarr, typeof (object));
                    // store the created array as our local variable #2
                    ilGen.Emit(OpCodes.Stloc_1);
                }
                else
                {
                    // An event with no parameters forwards a null argument array, and EventHandler
                    // then sends null rather than an empty carrier list.
                    ilGen.Emit(OpCodes.Ldnull);
                    ilGen.Emit(OpCodes.Stloc_1);
                }

                // now add the event name onto the stack ...
                ilGen.Emit(OpCodes.Ldstr, eventInfo.Name);
                // .. and store it to our local variable #1
                ilGen.Emit(OpCodes.Stloc_0);

                // now box all parameters
                for (var i = 0; i < listParameter.Count; i++)
                {
                    // first push the array as target for the "stelem_any"
                    ilGen.Emit(OpCodes.Ldloc_1);
                    // push also the current index onto the stack
                    ilGen.Emit(OpCodes.Ldc_I4, i);

                    // as first parameter is always this
                    // ldarg(0) must not be executed and so 
                    // we increase ldarg by one to retrieve all targeting parameters
                    ilGen.Emit(OpCodes.Ldarg, (short) i + 1);

                    // if it's a value type, we need to box it
                    if (listParameter[i].IsValueType)
                    {
                        // Value-type arguments must be boxed before Stelem_Ref; storing an unboxed
                        // struct into an object[] produces invalid IL.
                        ilGen.Emit(OpCodes.Box, listParameter[i]);
                    }

                    // now store the current value to the
                    // array (local variable #2)
                    ilGen.Emit(OpCodes.Stelem_Ref);
                }

                // execute a method of this class
                ilGen.Emit(OpCodes.Ldarg_0);

                // push the event name as first parameter
                ilGen.Emit(OpCodes.Ldloc_0);

                // push the parameter list as second parameter
                ilGen.Emit(OpCodes.Ldloc_1);

                // The delegate exists only so the MethodInfo of EventHandler can be taken; the
                // emitted Call binds to that method directly.
                Action<string, object[]> callMethod = EventHandler;

                var handler = callMethod.Method;
                ilGen.Emit(OpCodes.Call, handler);
                ilGen.Emit(OpCodes.Ret);

                var dlgt = dynamicMethod.CreateDelegate(typeEvent, this);
                // The handler is also stored so DisconnectEvents can remove the same delegate
                // instance later. An EventInfo already stored is skipped above, for example when
                // an event is reached through more than one base interface.
                eventInfo.AddEventHandler(LocalObject, dlgt);

                // add event info to our list
                _eventHandlers.Add(eventInfo, dlgt);
            }

            // Type.GetEvents on an interface returns only the events declared on that interface,
            // so each inherited interface is walked recursively.
            var interfaces = interfaceType.GetInterfaces();

            foreach (var type in interfaces)
            {
                ConnectEvents(type);
            }
        }

        private void DisconnectEvents()
        {
            if (_eventHandlers.Count == 0)
            {
                return;
            }

            foreach (var item in _eventHandlers)
            {
                item.Key.RemoveEventHandler(LocalObject, item.Value);
            }

            _eventHandlers.Clear();
        }

        private void DisposeLocalObject()
        {
            // is the local instance a disposeable object ...
            var disposable = LocalObject as IDisposable;
            if (disposable != null)
            {
                // ... do not dispose ETM control
                if (!(LocalObject is System.Windows.Forms.Control) || LocalObject is IProgressUi)
                    disposable.Dispose();
            }

            LocalObject = null;
        }

        private void EventHandler(string eventName, object[] args)
        {
            var methodRef = new MethodReference(MethodType.RaiseEvent, eventName);

            ParameterCarrier[] listCarrier = null;

            // A null argument array is forwarded as a null carrier list, not as an empty one.
            if (args != null)
            {
                listCarrier = (from object eachArg in args select ParameterCarrier.Create(eachArg)).ToArray();
            }

            _remoteInvocation.InvokeMethod(Reference, methodRef, listCarrier);
        }
    }
}
