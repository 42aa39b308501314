using System;

namespace JALREFEN.Intern.Interfaces
{
    /// <summary>
    /// A project node that supplies the control of one of its windows itself, instead of naming
    /// it through IQuaneVelControlInformation.
    /// </summary>
    public interface IQuaneVelProjectNodeInt
    {
        IAsyncResult BeginGetWindowControl(JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType uityp, string typinfo, AsyncCallback callback, object state);

        JALREFEN.Interfaces.IQuaneVelControl EndGetWindowControl(IAsyncResult asyncResult);
    }
}
