/*
 * Adds a parameterless request for edit user-interface information, ended through
 * EndGetGetEditUIInterfaceInfo.
 */
using System;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelControlInformation1: JALREFEN.Interfaces.IQuaneVelControlInformation
    {
        System.IAsyncResult BeginGetEditUIInterfaceInfo(AsyncCallback callback, object state);

        JALREFEN.Classes.QuaneVelUserInterfaceInformation EndGetGetEditUIInterfaceInfo(System.IAsyncResult asyncResult);
    }
}
