using System;
using System.Collections.Generic;
using System.Linq;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Messages;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal
{
  /// <summary>
  /// Collects all method parameters from the called method
  /// </summary>
  internal class ParameterAssembler
  {
    /// <summary>
    /// Wraps each argument for transfer; the wrapped carrier is what goes into the parameter list.
    /// </summary>
    private readonly IManagedObjectTable _mot;
    private readonly MethodType _methodType;
    private readonly string _methodName;
    private readonly string _interfaceName;
    /// <summary>
    /// Parameters and their type names are kept index-aligned, one entry each per declared
    /// argument, so the remote side can pick the matching overload.
    /// </summary>
    private readonly List<ParameterCarrier> _parameters;
    private readonly List<string> _parameterTypes;
    private readonly AsyncParameters _asyncParameters;

    private ObjectReference _reverseObjectRef;
    private MethodReference _methodReference;

    /// <summary>
    /// A null target interface leaves the interface name null on the method reference.
    /// </summary>
    public ParameterAssembler(IManagedObjectTable mot, MethodType methodType, string methodName, Type targetInterface = null)
    {
      _mot = mot;
      _methodType = methodType;
      _methodName = methodName;
      _interfaceName = targetInterface != null ? targetInterface.AssemblyQualifiedName : null;
      _parameters = new List<ParameterCarrier>();
      _parameterTypes = new List<string>();
      _asyncParameters = new AsyncParameters();
    }

    public IEnumerable<ParameterCarrier> Parameters { get { return _parameters; } }
    public AsyncParameters AsyncParameters { get { return _asyncParameters; } }
    /// <summary>
    /// Built lazily on first access and then cached, so any Add made after the first read is not
    /// reflected in the method reference.
    /// </summary>
    public MethodReference MethodReference
    {
      get
      {
        if (_methodReference == null)
        {
          _methodReference = new MethodReference(_methodType, _methodName, _parameterTypes, _interfaceName);
          _methodReference.ReverseObjectReference = _reverseObjectRef;
        }
        return _methodReference;
      }
    }

    /// <summary>
    /// The type name comes from the static type T, not the runtime type, so the signature matches
    /// the declared parameter even when the argument is a subtype or null.
    /// </summary>
    public ParameterAssembler Add<T>(T arg)
    {
      var carrier = _mot.WrapArgument(arg);
      _parameters.Add(carrier);

      var parameterType = typeof(T);
      _parameterTypes.Add(parameterType.AssemblyQualifiedName);
      // A non-null delegate argument becomes the reverse object, which lets the remote side call
      // back into this process.
      if (carrier != null && typeof(Delegate).IsAssignableFrom(parameterType))
      {
        // Only one reverse object fits into a method reference, so a second delegate argument
        // throws rather than silently replacing the first.
        if (_reverseObjectRef != null)
          throw new NotSupportedException("More than one reverse object in one CLR Extension invocation has not been supported yet.");
        _reverseObjectRef = carrier.ResolveObjectReference();
      }
      return this;
    }

    /// <summary>add progress callback</summary>
    /// <param name="progress">the progress callback will be transferred to the DTM instance</param>
    /// <returns>the method assembler</returns>
    public ParameterAssembler AddProgress(ProgressCallback progress)
    {
      // the ProgressCallback will only be registered in the assembler object because the ProgressCallback object must not be forwarded via WCF to the DTM side
      _parameters.Add(null);
      // A null placeholder plus the type name keeps positions and the signature intact while the
      // callback itself stays local.
      _parameterTypes.Add(typeof(ProgressCallback).AssemblyQualifiedName);
      _asyncParameters.Progress = progress;
      return this;
    }

    /// <summary>add progress callback</summary>
    /// <typeparam name="T">type of the object, which can be set at <see cref="Fdt.ProgressInfo"/></typeparam>
    /// <param name="progress">the progress callback will be transferred to the DTM instance</param>
    /// <returns>the method assembler</returns>
    public ParameterAssembler AddProgress<T>(ProgressCallback<T> progress)
    {
      // the ProgressCallback will only be registered in the assembler object because the ProgressCallback object must not be forwarded via WCF to the DTM side
      _parameters.Add(null);
      // Same as the non-generic overload; the closed generic type name keeps the signature
      // distinct for each T.
      _parameterTypes.Add(typeof(ProgressCallback<T>).AssemblyQualifiedName);
      _asyncParameters.Progress = progress;
      return this;
    }

    /// <summary>
    /// Adds two slots, callback then state, so parameter positions match the Begin method's
    /// signature.
    /// </summary>
    public void AddAsync(AsyncCallback callback, object asyncState)
    {
      // the callback and async state will only be registered in the assembler object because
      // they must not be forwarded via WCF to the DTM side
      _parameters.Add(null);
      _parameterTypes.Add(typeof(AsyncCallback).AssemblyQualifiedName);
      _parameters.Add(null);
      _parameterTypes.Add(typeof(object).AssemblyQualifiedName);
      _asyncParameters.Callback = callback;
      _asyncParameters.AsyncState = asyncState;
    }
  }
}
