/*
 * Requests user-interface information for an interface type and its type info, delivered by the
 * End call.
 */
using System;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelControlInformation
    {
        System.IAsyncResult BeginGetUserInterfaceInfo(JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType typ, string typinfo, AsyncCallback callback, object state);

        JALREFEN.Classes.QuaneVelUserInterfaceInformation EndGetUserInterfaceInfo(System.IAsyncResult asyncResult);
    }
}
