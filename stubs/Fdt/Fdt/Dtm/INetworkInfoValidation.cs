// Stand-in for the FDT 2 common components: a communication DTM validates the network data of its children.
using System;
using Fdt.Dtm.Network;

namespace Fdt.Dtm
{
    public interface INetworkInfoValidation
    {
        IAsyncResult BeginValidateNetworkInfo(NetworkDataInfo networkInfo, ProgressCallback progress, AsyncCallback callback, object asyncState);
        void CancelValidateNetworkInfo(IAsyncResult asyncResult);
        bool EndValidateNetworkInfo(IAsyncResult asyncResult);
    }
}
