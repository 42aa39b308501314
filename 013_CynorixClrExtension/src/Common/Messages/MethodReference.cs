using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  /// <summary>
  /// Names the member an invocation calls: its kind, name, parameter types (assembly-qualified
  /// names, to choose an overload) and, if set, the interface that declares it.
  /// </summary>
  [DataContract]
  public class MethodReference
  {
    public MethodReference(MethodType methodType)
      : this(methodType, null)
    {
    }

    public MethodReference(MethodType methodType, string name)
      : this(methodType, name, null)
    {
    }

    public MethodReference(MethodType methodType, string name, IEnumerable<string> parameterTypes)
      : this(methodType, name, parameterTypes, null)
    {
    }

    public MethodReference(MethodType methodType, string name, IEnumerable<string> parameterTypes, string interfaceName)
    {
      MethodType = methodType;
      Name = name;
      ParameterTypes = parameterTypes != null ? new List<string>(parameterTypes) : null;
      Interface = interfaceName;
    }

    [DataMember]
    public MethodType MethodType { get; private set; }

    [DataMember]
    public string Name { get; private set; }

    /// <summary>
    /// Gets the parameter types, or null if the member is found by its name alone.
    /// </summary>
    [DataMember]
    public List<string> ParameterTypes { get; private set; }

    [DataMember]
    public string Interface { get; private set; }

    /// <summary>
    /// Gets or sets the id of the asynchronous call this invocation belongs to.
    /// </summary>
    [DataMember]
    public Guid AsyncResultReference { get; set; }

    /// <summary>
    /// Gets or sets the reference of a delegate passed with the call, through which the other side
    /// calls back.
    /// </summary>
    [DataMember]
    public ObjectReference ReverseObjectReference { get; set; }
  }
}
