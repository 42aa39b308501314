/*
 * Reads and writes a profile as a single string, which BeginSetInformation takes as datastream and
 * confirms with a bool.
 */
using System;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelProfileInformation
    {
        System.IAsyncResult BeginGetInformation( AsyncCallback callback, object state);

        String EndGetInformation(System.IAsyncResult asyncResult);

        System.IAsyncResult BeginSetInformation(String datastream, AsyncCallback callback, object state);

        bool EndSetInformation(System.IAsyncResult asyncResult);
    }
}
