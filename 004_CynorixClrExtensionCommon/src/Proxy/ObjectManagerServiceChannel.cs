/*
 * Drives the frame application's end of a transport channel to a host process. Connect must run
 * first: it creates the client channel, connects it to the server id and starts listening. Each
 * public method then builds one request message, sends it with ExecuteSynchroneousRequest and
 * reads the typed response. Calls coming from the host arrive in HandleRequest and are passed on
 * to the local invocation given to the constructor. The one client channel is shared by all calls
 * and is released by Dispose.
 */
namespace Fdt.ClrExtension.Common.Proxy
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Threading;
    using Fdt.ClrExtension.Common.Messages;
    using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
    using Fdt.ClrExtension.Common.Transporters;
    using Fdt.Deployment;
    using Fdt.Dtm;

    /// <summary>
    /// The frame application's end of the channel to the host process: it sends the requests the
    /// host's surrogate manager serves, and hands the calls the host makes back (to callbacks and
    /// other local objects) to the local invocation.
    /// </summary>
    internal class ObjectManagerServiceChannel : TransporterBase, IGenericInvocation
    {
        /// <summary>
        /// Identifies the host endpoint. It is used only by Connect.
        /// </summary>
        private readonly string _serverId;
        /// <summary>
        /// Receives the invocations and disposals that the host sends back through HandleRequest.
        /// </summary>
        private readonly IGenericInvocation _localInvocation;
        /// <summary>
        /// Null until Connect runs, and set back to null by Dispose. Disconnect checks for null so
        /// that it does nothing before Connect or after Dispose.
        /// </summary>
        private ITransportClientChannel _clientChannel;

        /// <summary>
        /// Only stores its arguments; nothing is connected until Connect is called.
        /// </summary>
        public ObjectManagerServiceChannel(string serverId, IGenericInvocation localInvocation)
        {
            _serverId = serverId;
            _localInvocation = localInvocation;
        }

        public void Connect()
        {
            // The order matters: the channel is connected to _serverId before StartListening
            // starts taking incoming requests. Without listening, the host's calls back into this
            // side would not reach HandleRequest.
            _clientChannel = GetChannelProvider().CreateClientChannel();
            _clientChannel.Connect(_serverId);
            StartListening(_clientChannel);
        }

        /// <summary>
        /// Disconnects but keeps the channel object; only Dispose releases it and clears the field.
        /// </summary>
        public void Disconnect()
        {
            if (_clientChannel != null)
            {
                _clientChannel.Disconnect();
            }
        }

        /// <summary>
        /// Both configuration strings are sent unchanged in one InitializeRequest. The response is
        /// awaited but carries nothing the method uses.
        /// </summary>
        public void Initialize(string interactionManagerConfiguration, string appDomainExtensionConfiguration)
        {
            var request = new InitializeRequest
            {
                InteractionManagerConfiguration = interactionManagerConfiguration,
                AppDomainExtensionConfiguration = appDomainExtensionConfiguration
            };
            ExecuteSynchroneousRequest<InitializeRequest, InitializeResponse>(request);
        }

        public void ChangeCulture(CultureInfo culture)
        {
            // Only the culture name crosses the channel. A null culture throws a
            // NullReferenceException here, before anything is sent.
            var request = new ChangeCultureRequest { CultureName = culture.Name };
            ExecuteSynchroneousRequest<ChangeCultureRequest, ChangeCultureResponse>(request);
        }

        /// <summary>
        /// Sends the current thread's UI culture name along with the request. The ref path is
        /// overwritten with ResolvedDtmRootPath from the response, so the caller sees the path the
        /// host actually resolved, for example a relative input replaced by whatever the host
        /// returns.
        /// </summary>
        public ObjectReference LoadDtm(ref string dtmRootPath, DynamicClassReference dtmRef)
        {
            var request = new LoadDtmRequest
            {
                UiCulture = Thread.CurrentThread.CurrentUICulture.Name,
                DtmRootPath = dtmRootPath,
                DtmRef = dtmRef
            };
            var response = ExecuteSynchroneousRequest<LoadDtmRequest, LoadDtmResponse>(request);
            dtmRootPath = response.ResolvedDtmRootPath;
            return response.DtmReference;
        }

        public ObjectReference LoadDtmInfoBuilder(ref string dtmRootPath, DynamicClassReference dtmInfoRef)
        {
            // Unlike LoadDtm and LoadDtmUi, this request carries no UI culture.
            var request = new LoadDtmInfoBuilderRequest { DtmRootPath = dtmRootPath, DtmInfoRef = dtmInfoRef };
            var response = ExecuteSynchroneousRequest<LoadDtmInfoBuilderRequest, LoadDtmInfoBuilderResponse>(request);
            dtmRootPath = response.ResolvedDtmRootPath;
            return response.DtmInfoReference;
        }

        public ObjectReference LoadDtmUi(ref string dtmRootPath, AssemblyInfo assemblyInfo, UiFunctionInfo uiFunctionInfo)
        {
            var request = new LoadDtmUiRequest
            {
                UiCulture = Thread.CurrentThread.CurrentUICulture.Name,
                DtmRootPath = dtmRootPath,
                AssemblyInfo = assemblyInfo,
                UiFunctionInfo = ParameterCarrier.Create(uiFunctionInfo)
            };
            var response = ExecuteSynchroneousRequest<LoadDtmUiRequest, LoadDtmUiResponse>(request);
            dtmRootPath = response.ResolvedDtmRootPath;
            return response.DtmUiReference;
        }

        public ObjectReference LoadStaticFunction(ref string dtmRootPath, DynamicClassReference staticFunctionRef)
        {
            // No UI culture is sent. The ref path is again replaced by the one the host resolved.
            var request = new LoadStaticFunctionRequest { DtmRootPath = dtmRootPath, StaticFunctionRef = staticFunctionRef };
            var response = ExecuteSynchroneousRequest<LoadStaticFunctionRequest, LoadStaticFunctionResponse>(request);
            dtmRootPath = response.ResolvedDtmRootPath;
            return response.StaticFunctionReference;
        }

        /// <summary>
        /// Sends the window configuration and three object references, and returns the host's
        /// reference to the new window. That reference is what ShowHostWindow and
        /// CloseDtmUserInterface take.
        /// </summary>
        public HostWindowReference CreateHostWindow(HostWindowConfiguration hostWindowConfiguration, ObjectReference closeRequestHandler, ObjectReference dtmUiFunction, ObjectReference uiStatus)
        {
            var request = new CreateHostWindowRequest
            {
                WindowConfiguration = hostWindowConfiguration,
                CloseRequestHandler = closeRequestHandler,
                DtmUiFunction = dtmUiFunction,
                UiStatus = uiStatus
            };
            var response = ExecuteSynchroneousRequest<CreateHostWindowRequest, CreateHostWindowResponse>(request);
            return response.WindowReference;
        }

        public IntPtr ShowHostWindow(HostWindowReference hostWindowReference)
        {
            var request = new ShowHostWindowRequest { WindowReference = hostWindowReference };
            var response = ExecuteSynchroneousRequest<ShowHostWindowRequest, ShowHostWindowResponse>(request);
            // The response's handle is nullable. When it carries no value the method returns
            // IntPtr.Zero, so a caller cannot tell "no window" from a zero handle.
            return response.WindowHandle.HasValue ? new IntPtr(response.WindowHandle.Value) : IntPtr.Zero;
        }

        public void CloseDtmUserInterface(HostWindowReference hostWindowReference)
        {
            var request = new CloseDtmUserInterfaceRequest { WindowReference = hostWindowReference };
            ExecuteSynchroneousRequest<CloseDtmUserInterfaceRequest, CloseDtmUserInterfaceResponse>(request);
        }

        public IntPtr CreateClientWindow(ObjectReference dtmUiFunctionRef)
        {
            var request = new CreateClientWindowRequest { DtmUiFunction = dtmUiFunctionRef };
            var response = ExecuteSynchroneousRequest<CreateClientWindowRequest, CreateClientWindowResponse>(request);
            // Here the response handle is not nullable and is turned into an IntPtr directly, with
            // no zero fallback.
            return new IntPtr(response.WindowHandle);
        }

        /// <summary>
        /// The explicit IGenericInvocation implementation is the outgoing direction: it asks the
        /// host to dispose the target. HandleRequest covers the same request type coming the other
        /// way.
        /// </summary>
        void IGenericInvocation.InvokeDispose(ObjectReference target)
        {
            var request = new DisposeRequest { Target = target };
            ExecuteSynchroneousRequest<DisposeRequest, DisposeResponse>(request);
        }

        /// <summary>
        /// Sends the target, the method and the parameter carriers as one request, and returns the
        /// host's InvokeResult unchanged.
        /// </summary>
        InvokeResult IGenericInvocation.InvokeMethod(ObjectReference target, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers)
        {
            var request = new InvokeMethodRequest(target, method, parameterCarriers);
            var response = ExecuteSynchroneousRequest<InvokeMethodRequest, InvokeMethodResponse>(request);
            return response.InvokeResult;
        }

        /// <summary>
        /// Serves the calls of the host process: invocations of and releases of the objects this
        /// side gave it (callbacks, frame objects).
        /// </summary>
        protected override TransporterResponse HandleRequest(TransporterRequest request)
        {
            // The dispatch is checked by the request's runtime type. A method invocation is tried
            // first and answered with its result; a dispose is tried next.
            var invokeRequest = request as InvokeMethodRequest;
            if (invokeRequest != null)
            {
                var invokeResult = _localInvocation.InvokeMethod(invokeRequest.Target, invokeRequest.Method, invokeRequest.ParameterCarriers);
                return new InvokeMethodResponse { InvokeResult = invokeResult };
            }

            var disposeRequest = request as DisposeRequest;
            if (disposeRequest != null)
            {
                // The dispose is answered with an empty DisposeResponse once the local invocation
                // returns.
                _localInvocation.InvokeDispose(disposeRequest.Target);
                return new DisposeResponse();
            }

            // Every other request type fails, and the exception message names that type in full.
            throw new NotSupportedException(request.GetType().FullName);
        }

        protected override void Dispose(bool disposing)
        {
            // Releases the client channel only when disposing and only once. Clearing the field
            // makes a second Dispose, and any later Disconnect, skip the channel. The base class
            // is disposed last, after the channel.
            if (disposing && _clientChannel != null)
            {
                _clientChannel.Dispose();
                _clientChannel = null;
            }

            base.Dispose(disposing);
        }
    }
}
