using System;
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  /// <summary>
  /// The answer to a request whose handling threw an exception.
  /// </summary>
  [DataContract]
  public class InternalErrorResponse : TransporterResponse
  {
    public InternalErrorResponse(Exception exception)
    {
      Exception = ExceptionInfo.Create(exception);
    }

    [DataMember]
    public ExceptionInfo Exception { get; private set; }
  }
}
