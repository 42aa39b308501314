/*
 * Every connect, transaction, cancel and disconnect call is traced under the category
 * "Communication" and then passed on unchanged to the wrapped ICommunication. A call that throws
 * is traced a second time with its exception message, and the exception is then rethrown. All
 * interface methods go through the generic Logged helper, so the trace format lives in one place.
 * The log identifier and DTM id given to the constructor start every trace line, which lets you
 * tell apart the lines of several DTMs.
 */
using System;
using System.Diagnostics;
using Fdt;
using Fdt.Communication;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Proxies
{
    /// <summary>
    /// An ICommunication that writes each call (and each failure) to the trace under a log identifier, then passes it
    /// on. Chosen when the setting CommLogIdentifier is set.
    /// (The FDT 2 runtime's one logs through a CommunicationLoggerFdt2 that is not in this
    /// repository either, so this one writes to System.Diagnostics.Trace.)
    /// </summary>
    internal class LoggingCommunicationProxy : ICommunication
    {
        private readonly ICommunication mCommunication;
        private readonly string mLogIdentifier;
        private readonly string mDtmId;

        /// <summary>
        /// Only the communication is checked. A null logIdentifier or dtmId is accepted, and
        /// string.Format prints it as an empty string in every trace line.
        /// </summary>
        public LoggingCommunicationProxy(ICommunication communication, string logIdentifier, string dtmId)
        {
            if (communication == null)
            {
                throw new ArgumentNullException("communication");
            }

            mCommunication = communication;
            mLogIdentifier = logIdentifier;
            mDtmId = dtmId;
        }

        public IAsyncResult BeginConnect(ConnectRequest request, AbortCallback abortCallback, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Logged("BeginConnect", () => mCommunication.BeginConnect(request, abortCallback, progress, callback, asyncState));
        }

        public void CancelConnect(IAsyncResult asyncResult)
        {
            // Logged needs a Func<T>, so the void cancel call is wrapped in a lambda that returns
            // 0, and that 0 is discarded.
            Logged("CancelConnect", () => { mCommunication.CancelConnect(asyncResult); return 0; });
        }

        public ConnectResponse EndConnect(IAsyncResult asyncResult)
        {
            return Logged("EndConnect", () => mCommunication.EndConnect(asyncResult));
        }

        public IAsyncResult BeginCommunicationRequest(FdtList<TransactionRequest> request, Guid communicationReference, ProgressCallback<FdtList<TransactionResponse>> progress, AsyncCallback callback, object asyncState)
        {
            return Logged("BeginCommunicationRequest", () => mCommunication.BeginCommunicationRequest(request, communicationReference, progress, callback, asyncState));
        }

        public void CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            Logged("CancelCommunicationRequest", () => { mCommunication.CancelCommunicationRequest(asyncResult); return 0; });
        }

        public FdtList<TransactionResponse> EndCommunicationRequest(IAsyncResult asyncResult)
        {
            return Logged("EndCommunicationRequest", () => mCommunication.EndCommunicationRequest(asyncResult));
        }

        public IAsyncResult BeginDisconnect(DisconnectRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Logged("BeginDisconnect", () => mCommunication.BeginDisconnect(request, progress, callback, asyncState));
        }

        public DisconnectResponse EndDisconnect(IAsyncResult asyncResult)
        {
            return Logged("EndDisconnect", () => mCommunication.EndDisconnect(asyncResult));
        }

        /// <summary>
        /// The entry line is written before the call, so identifier X and DTM D give "X D:
        /// EndConnect". On failure a second line "X D: EndConnect failed: &lt;message&gt;" follows.
        /// Success writes nothing more, so an entry line with no failure line means the call
        /// returned normally. The bare throw keeps the exception's stack trace. For Begin calls
        /// only the start is traced here, and a failure of the operation itself shows up at the
        /// matching End call.
        /// </summary>
        private T Logged<T>(string call, Func<T> action)
        {
            Trace.WriteLine(string.Format("{0} {1}: {2}", mLogIdentifier, mDtmId, call), "Communication");
            try
            {
                return action();
            }
            catch (Exception ex)
            {
                Trace.WriteLine(string.Format("{0} {1}: {2} failed: {3}", mLogIdentifier, mDtmId, call, ex.Message), "Communication");
                throw;
            }
        }
    }
}
