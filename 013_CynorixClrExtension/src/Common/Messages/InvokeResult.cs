/*
 * Holds the outcome of one call: either an exception (second constructor) or a return value with
 * by-ref parameters (third). Binary save and load both iterate GetCarriers, so they visit the
 * carriers in the same order. An exception result leaves both carrier members null, so neither
 * pass does anything.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.Messages
{
  /// <summary>
  /// The result of an invocation: the return value and the values of the by-ref parameters, or the
  /// exception the member threw.
  /// </summary>
  [DataContract]
  public class InvokeResult : IBinaryProvider
  {
    public InvokeResult()
    {
    }

    public InvokeResult(ExceptionInfo exception)
    {
      Exception = exception;
    }

    public InvokeResult(ParameterCarrier returnValue, IEnumerable<ParameterCarrier> byRefParameters)
    {
      ReturnValue = returnValue;
      // Copies the sequence; null stays null.
      ByRefParameters = byRefParameters != null ? new List<ParameterCarrier>(byRefParameters) : null;
    }

    [DataMember]
    public ExceptionInfo Exception { get; private set; }

    [DataMember]
    public ParameterCarrier ReturnValue { get; private set; }

    [DataMember]
    public List<ParameterCarrier> ByRefParameters { get; private set; }

    void IBinaryProvider.SaveBinary(IBinaryManager manager)
    {
      foreach (var carrier in GetCarriers())
      {
        ((IBinaryProvider)carrier).SaveBinary(manager);
      }
    }

    void IBinaryProvider.LoadBinary(IBinaryManager manager)
    {
      foreach (var carrier in GetCarriers())
      {
        ((IBinaryProvider)carrier).LoadBinary(manager);
      }
    }

    /// <summary>
    /// Yields the return value first, then each non-null by-ref parameter in list order. Example: a
    /// return value r and by-refs [a, null, b] yield r, a, b. An exception-only result yields
    /// nothing.
    /// </summary>
    private IEnumerable<ParameterCarrier> GetCarriers()
    {
      if (ReturnValue != null)
      {
        yield return ReturnValue;
      }

      if (ByRefParameters != null)
      {
        foreach (var carrier in ByRefParameters)
        {
          if (carrier != null)
          {
            yield return carrier;
          }
        }
      }
    }
  }
}
