/*
 * Pairs a data item type with local and remote support flags; the load, save and validation
 * methods read only its Type.
 */
using System;
namespace SOLRIREL.UpdateManager.Serializer.Classes.Data
{
    public class clsSupportedType
    {
        public readonly Type Type;
        public readonly bool LocalSupported;
        public readonly bool RemoteSupported;
        public clsSupportedType(Type type, bool remotesupported = true, bool localsupported = true)
        {
            this.Type = type;
            this.LocalSupported = localsupported;
            this.RemoteSupported = remotesupported;
        }
    }
}
