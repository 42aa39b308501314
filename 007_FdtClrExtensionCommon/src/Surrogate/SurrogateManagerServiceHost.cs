/*
 * Serves a local ISurrogateManager to the peer at the other end of a transporter channel, and also
 * calls back into that peer. Each incoming request is matched by type in a fixed chain of casts.
 * It is then forwarded to LocalService, and the result is wrapped in the matching response type;
 * TransporterBase stamps the message id and sends it back. The two IGenericInvocation members go
 * the other way: they send a DisposeRequest or an InvokeMethodRequest to the peer and block until
 * it answers. The thread UI culture is kept in one field, restored at the start of every handled
 * request and replaced by a ChangeCultureRequest.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Threading;

using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Transporters;


namespace Fdt.ClrExtension.Common.Surrogate
{
  internal class SurrogateManagerServiceHost : TransporterServer<ISurrogateManager>, IGenericInvocation
  {
    /// <summary>
    /// UI culture put back on the handling thread before each request. It starts as the
    /// constructing thread's culture and is replaced only by a ChangeCultureRequest.
    /// </summary>
    private CultureInfo _currentUiCulture;

    public SurrogateManagerServiceHost(ISurrogateManager localService)
      : base(localService)
    {
      _currentUiCulture = Thread.CurrentThread.CurrentUICulture;
    }

    /// <summary>
    /// Sends a dispose request for target to the peer and blocks until the DisposeResponse arrives.
    /// A failure on the peer comes back out of ExecuteSynchroneousRequest as a
    /// ClrExtensionException.
    /// </summary>
    void IGenericInvocation.InvokeDispose(ObjectReference target)
    {
      var request = new DisposeRequest { Target = target };

      ExecuteSynchroneousRequest<DisposeRequest, DisposeResponse>(request);
    }

    /// <summary>
    /// Sends target, method and parameter carriers to the peer in one InvokeMethodRequest, blocks
    /// until the reply and returns its InvokeResult unchanged.
    /// </summary>
    InvokeResult IGenericInvocation.InvokeMethod(ObjectReference target, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers)
    {
      var request = new InvokeMethodRequest(target, method, parameterCarriers);
      var response = ExecuteSynchroneousRequest<InvokeMethodRequest, InvokeMethodResponse>(request);
      return response.InvokeResult;
    }

    [SuppressMessage("Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling")]
    protected override TransporterResponse HandleRequest(TransporterRequest request)
    {
      // Resetting first keeps a culture set on this thread by an earlier LoadDtm or LoadDtmUi
      // request from carrying over into later requests; those two branches override it again for
      // their own call.
      Thread.CurrentThread.CurrentUICulture = _currentUiCulture;
      
      var loadDtmRequest = request as LoadDtmRequest;
      if (loadDtmRequest != null)
      {
        // The culture comes from the request's UiCulture name and applies to this call only; it is
        // not stored in _currentUiCulture. An unknown name makes the CultureInfo constructor
        // throw, and the exception goes back to the sender as an error response.
        var uiCulture = new CultureInfo(loadDtmRequest.UiCulture);
        Thread.CurrentThread.CurrentUICulture = uiCulture;
        var dtmRootPath = loadDtmRequest.DtmRootPath;
        // The root path is passed by ref, so LoadDtm may replace it, and whatever it holds
        // afterwards goes back as ResolvedDtmRootPath. The DtmInfoBuilder, static function and
        // DtmUi branches follow the same pattern.
        var dtmRef = LocalService.LoadDtm(ref dtmRootPath, loadDtmRequest.DtmRef);
        var response = new LoadDtmResponse { DtmReference = dtmRef, ResolvedDtmRootPath = dtmRootPath };
        return response;
      }

      var loadDtmInfoBuilderRequest = request as LoadDtmInfoBuilderRequest;
      if (loadDtmInfoBuilderRequest != null)
      {
        var dtmRootPath = loadDtmInfoBuilderRequest.DtmRootPath;
        var dtmInfoRef = LocalService.LoadDtmInfoBuilder(ref dtmRootPath, loadDtmInfoBuilderRequest.DtmInfoRef);
        var response = new LoadDtmInfoBuilderResponse { DtmInfoReference = dtmInfoRef, ResolvedDtmRootPath = dtmRootPath };
        return response;
      }

      var loadStaticFunctionRequest = request as LoadStaticFunctionRequest;
      if (loadStaticFunctionRequest != null)
      {
        var dtmRootPath = loadStaticFunctionRequest.DtmRootPath;
        var staticFunctionRef = LocalService.LoadStaticFunction(ref dtmRootPath, loadStaticFunctionRequest.StaticFunctionRef);
        var response = new LoadStaticFunctionResponse { StaticFunctionReference = staticFunctionRef, ResolvedDtmRootPath = dtmRootPath };
        return response;
      }

      var loadDtmUiRequest = request as LoadDtmUiRequest;
      if (loadDtmUiRequest != null)
      {
        var uiCulture = new CultureInfo(loadDtmUiRequest.UiCulture);
        Thread.CurrentThread.CurrentUICulture = uiCulture;
        var dtmRootPath = loadDtmUiRequest.DtmRootPath;

        // The UI function handed to LoadDtmUi is obtained from the request through the static
        // Resolve of LoadDtmUiRequest, while the root path still travels by ref.
        var uiFunction = LoadDtmUiRequest.Resolve(loadDtmUiRequest);
        var dtmUiRef = LocalService.LoadDtmUi(ref dtmRootPath, loadDtmUiRequest.AssemblyInfo, uiFunction);
        var response = new LoadDtmUiResponse { DtmUiReference = dtmUiRef, ResolvedDtmRootPath = dtmRootPath };
        return response;
      }

      var initializeRequest = request as InitializeRequest;
      if (initializeRequest != null)
      {
        // Initialize returns nothing, so the empty response only tells the waiting caller that it
        // finished. If Initialize throws, this response is dropped and an error response is sent
        // instead.
        var response = new InitializeResponse();

        LocalService.Initialize(initializeRequest.InteractionManagerConfiguration, initializeRequest.AppDomainExtensionConfiguration);

        return response;
      }

      var invokeRequest = request as InvokeMethodRequest;
      if (invokeRequest != null)
      {
        var invokeResult = LocalService.InvokeMethod(invokeRequest.Target, invokeRequest.Method, invokeRequest.ParameterCarriers);
        var response = new InvokeMethodResponse { InvokeResult = invokeResult };
        return response;
      }

      var createHostWindowRequest = request as CreateHostWindowRequest;
      if (createHostWindowRequest != null)
      {
        var windowRef = LocalService.CreateHostWindow(createHostWindowRequest.WindowConfiguration, createHostWindowRequest.CloseRequestHandler,
                                                      createHostWindowRequest.DtmUiFunction, createHostWindowRequest.UiStatus);
        var response = new CreateHostWindowResponse { WindowReference = windowRef };
        return response;
      }

      var showHostWindowRequest = request as ShowHostWindowRequest;
      if (showHostWindowRequest != null)
      {
        var windowHandle = LocalService.ShowHostWindow(showHostWindowRequest.WindowReference);
        var response = new ShowHostWindowResponse();
        // A zero handle leaves WindowHandle unset. Any other handle is widened to a 64-bit value,
        // so it fits the message whatever the process's pointer size.
        if (windowHandle != IntPtr.Zero)
          response.WindowHandle = windowHandle.ToInt64();
        return response;
      }

      var createClientWindowRequest = request as CreateClientWindowRequest;
      if (createClientWindowRequest != null)
      {
        var windowHandle = LocalService.CreateClientWindow(createClientWindowRequest.DtmUiFunction);

        // Unlike ShowHostWindow, the handle is copied even when it is zero.
        var response = new CreateClientWindowResponse { WindowHandle = windowHandle.ToInt64() };

        return response;
      }

      var closeWindowRequest = request as CloseDtmUserInterfaceRequest;
      if (closeWindowRequest != null)
      {
        var response = new CloseDtmUserInterfaceResponse();
        LocalService.CloseDtmUserInterface(closeWindowRequest.WindowReference);
        return response;
      }

      var disposeTargetRequest = request as DisposeRequest;
      if (disposeTargetRequest != null)
      {
        LocalService.InvokeDispose(disposeTargetRequest.Target);
        var response = new DisposeResponse();
        return response;
      }

      var changeCultureRequest = request as ChangeCultureRequest;
      if (changeCultureRequest != null)
      {
        // The new culture is stored before LocalService is told, so every later request starts
        // from it in the reset at the top of this method.
        _currentUiCulture = new CultureInfo(changeCultureRequest.CultureName);
        LocalService.ChangeCulture(_currentUiCulture);

        var response = new ChangeCultureResponse();
        return response;
      }

      // A request type that no branch matches ends here. TransporterBase catches the exception and
      // returns it to the sender as an InternalErrorResponse.
      throw new NotImplementedException();
    }
  }
}
