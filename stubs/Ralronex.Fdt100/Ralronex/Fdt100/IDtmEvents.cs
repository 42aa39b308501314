// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmEvents.
namespace Ralronex.Fdt100
{
    /// <summary>
    /// Declares the FDT 1.2 IDtmEvents callbacks, each keyed by string identifiers, some with a
    /// bool result.
    /// </summary>
    public interface IDtmEvents
    {
        void OnApplicationClosed(string empty);
        void OnChannelFunctionChanged(string itemId, string remoteTag);
        void OnDownloadFinished(string deviceId, bool result);
        void OnErrorMessage(string tagOptionString, string errorMessage);
        void OnFunctionChanged(string itemId);
        void OnInvokedFunctionFinished(string commandId, bool result);
        void OnNavigation(string navigationInfo);
        void OnOnlineStateChanged(string deviceId, bool online);
        void OnParameterChanged(string itemId, string value);
        void OnPreparedToRelease(string reserved);
        void OnPreparedToReleaseCommunication(string channelId);
        void OnPrint(string deviceId, string printInfo);
        void OnProgress(string commandId, string text, short position, bool enableAbort);
        void OnScanResponse(string commandId, string name);
        void OnUploadFinished(string deviceId, bool result);
    }
}
