namespace PWDO_FDT.Controls
{
    using System.Threading;
    using System.Windows.Forms;

    using Fdt.Fits;

    /// <summary>
    /// The host of an FDT 3 web user interface in a window of the add-in (IEnvironmentDtmUiHostFdt3
    /// AddWebUi): its view takes the place of the browser that runs the DTM's start page. The
    /// frame has no browser, so the view stays empty and the page never starts: the function's
    /// initialisation is answered as failed, its close as done.
    /// </summary>
    internal class clsDtmWebUiHost : IDtmWebUiHost, IDtmWebUiFunction, IDtmWebUiMessageEvents
    {
        private IDtmWebUiFunctionCallback m_Callback = null;

        internal clsDtmWebUiHost()
        {
            View = new Panel();
        }

        internal Control View { get; private set; }

        public IDtmWebUiFunction DtmWebUiFunction { get { return this; } }

        public IDtmWebUiMessageEvents DtmWebUiMessageEvents { get { return this; } }

        public void InitAsync(DtmWebUiFunctionInitArguments arguments, IDtmWebUiFunctionCallback callback, IDtmWebUiMessaging messaging, IWebTrace trace)
        {
            m_Callback = callback;
            ThreadPool.QueueUserWorkItem(_ => callback.InitCallback(arguments.InvokeId, DtmWebUiInitResult.Failed));
        }

        public void CloseAsync(string invokeId, string asyncId)
        {
            IDtmWebUiFunctionCallback callback = m_Callback;
            if (callback != null) ThreadPool.QueueUserWorkItem(_ => callback.CloseCallback(invokeId, DtmWebUiCloseResult.Ok, null));
        }

        public void DtmSpecificEventOccured(DtmWebUiMessage[] messages)
        {
        }

        public void TransactionStarted()
        {
        }

        public void TransactionCommitted(FdtFitsDataSubSetInfo[] items)
        {
        }

        public void TransactionClosed()
        {
        }
    }
}
