/*
 * Runs a two-way request/response protocol over an ITransportChannel. ExecuteSynchroneousRequest
 * stamps each request with an id from a process-wide counter and registers a pooled event under
 * that id. It then sends the request and blocks until OnResponseReceived stores the matching
 * response and sets the event. Incoming requests are queued to a thread group, handled by the
 * subclass's HandleRequest and answered with the same id. Any exception from HandleRequest becomes
 * an InternalErrorResponse, which the requesting side rethrows as ClrExtensionException.
 * StartListening must run before any request is sent, because _channel is null until then.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Threading;

using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.Transporters.NamedPipeTransporters;
using Fdt.FrameComponent.Utilities;

namespace Fdt.ClrExtension.Common.Transporters
{
  internal abstract class TransporterBase : IDisposable
  {
    private readonly Dictionary<long, TransporterResponse> _responses;
    private readonly object _syncRoot;
    private readonly Dictionary<long, ManualResetEvent> _messageEvents;
    /// <summary>
    /// Static counter shared by every transporter in the process; each request takes the next
    /// value.
    /// </summary>
    private static long _lastMessageId;
    private Pool<ManualResetEvent> _eventPool;

    private ITransportChannel _channel;

    private ThreadGroup _threadGroup;

    protected TransporterBase()
    {
      _responses = new Dictionary<long, TransporterResponse>();
      _syncRoot = new object();
      _messageEvents = new Dictionary<long, ManualResetEvent>();

      // Events are pooled and reset before each use, so a wait never sees an earlier request's
      // signal.
      _eventPool = new Pool<ManualResetEvent>(() => new ManualResetEvent(false));

      _threadGroup = new ThreadGroup(typeof(TransporterBase).Name, 16);
    }

    public void Dispose()
    {
      Dispose(true);
    }

    protected static ITransportChannelProvider GetChannelProvider()
    {
      return new NamedPipeChannelProvider();
    }

    protected virtual void Dispose(bool disposing)
    {
      if (disposing)
      {
        if (_threadGroup != null)
        {
          _threadGroup.Dispose();
          _threadGroup = null;
        }

        // Clearing _eventPool also makes OnRequestReceived drop any request that arrives
        // afterwards.
        if (_eventPool != null)
        {
          _eventPool.Dispose();
          _eventPool = null;
        }
      }
    }

    /// <summary>
    /// The channel calls OnRequestReceived for incoming requests and OnResponseReceived for answers
    /// to this side's requests.
    /// </summary>
    protected void StartListening(ITransportChannel channel)
    {
      _channel = channel;
      _channel.StartListening(OnRequestReceived, OnResponseReceived);
    }

    protected abstract TransporterResponse HandleRequest(TransporterRequest request);

    protected TResponse ExecuteSynchroneousRequest<TRequest, TResponse>(TRequest request)
      where TRequest : TransporterRequest
      where TResponse : TransporterResponse
    {
      ManualResetEvent messageEvent;
      lock (_syncRoot)
      {
        // The id, the event and its registration are all set up under the lock before sending, so
        // a response that arrives immediately already finds its event.
        request.MessageId = ++_lastMessageId;
        messageEvent = _eventPool.GetInstance();
        messageEvent.Reset();
        _messageEvents.Add(request.MessageId, messageEvent);
      }

      _channel.SendMessage(request);

      // Waits without a timeout; the caller stays blocked until a response with this id arrives.
      messageEvent.WaitOne();

      TransporterResponse response;
      lock (_syncRoot)
      {
        // OnResponseReceived stored the response before setting the event, so it is present here.
        response = _responses[request.MessageId];
        _responses.Remove(request.MessageId);
        _messageEvents.Remove(request.MessageId);
        _eventPool.ReleaseInstance(messageEvent);
      }

      // A request whose handling threw on the other side is answered with the exception.
      var errorResponse = response as InternalErrorResponse;
      if (errorResponse != null)
      {
        throw new Fdt.ClrExtension.Exceptions.ClrExtensionException(errorResponse.Exception.Message, ExceptionInfo.Resolve(errorResponse.Exception));
      }

      // The cast throws InvalidCastException if the peer answered with a different response type.
      return (TResponse)response;
    }

    private void OnRequestReceived(TransporterRequest request)
    {
      if (_eventPool == null)
      {
        return;
      }
      // Handling is queued to the thread group, so the channel's callback returns without waiting
      // for HandleRequest.
      _threadGroup.QueueUserWorkItem(OnRequestReceivedWorkItem, request);
    }

    [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
    private void OnRequestReceivedWorkItem(object state)
    {
      var request = (TransporterRequest)state;

      TransporterResponse response;
      try
      {
        response = HandleRequest(request);
      }
      catch (Exception x)
      {
        response = new InternalErrorResponse(x);
      }

      // The answer carries the request's id so the sender's OnResponseReceived can pair it with
      // its waiting call.
      response.MessageId = request.MessageId;

      _channel.SendMessage(response);
    }

    private void OnResponseReceived(TransporterResponse response)
    {
      ManualResetEvent messageEvent;
      lock (_syncRoot)
      {
        // Each response must carry the id of a request that is still waiting here: a repeated id
        // makes Add throw, and an unknown id makes the lookup throw.
        _responses.Add(response.MessageId, response);
        messageEvent = _messageEvents[response.MessageId];
        messageEvent.Set();
      }
    }
  }
}
