using System;
using System.Globalization;
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  /// <summary>
  /// Identifies an object registered in a managed object table, together with the interface under
  /// which it is offered to the other side.
  /// </summary>
  [DataContract]
  public class ObjectReference
  {
    public ObjectReference(Type interfaceType)
      : this(Guid.NewGuid(), interfaceType != null ? interfaceType.AssemblyQualifiedName : null)
    {
    }

    public ObjectReference(Guid id, string implementedInterface)
    {
      Id = id;
      ImplementedInterface = implementedInterface;
    }

    [DataMember]
    public Guid Id { get; private set; }

    [DataMember]
    public string ImplementedInterface { get; private set; }

    public override string ToString()
    {
      return string.Format(CultureInfo.InvariantCulture, "{0} [{1}]", Id, ImplementedInterface);
    }
  }
}
