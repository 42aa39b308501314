using System;
using System.Collections.ObjectModel;
using System.Reflection;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Loads the assembly of an installed FDT 3 protocol and lists the protocol specific types it declares.
    /// </summary>
    public interface IProtocolManifestReaderFdt3
    {
        Assembly LoadProtocolAssembly(Guid protocolGuid);

        ReadOnlyCollection<Type> GetProtocolSpecificAttributeTypes(Assembly protocolAssembly);
    }
}
