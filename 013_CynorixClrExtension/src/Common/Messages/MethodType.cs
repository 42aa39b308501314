/*
 * Numbers the call kinds: synchronous calls, property access, events, and asynchronous call steps.
 */
namespace Fdt.ClrExtension.Common.Messages
{
  public enum MethodType
  {
    Undefined = 0,

    SynchronousMethod = 1,
    PropertyGet = 2,
    PropertySet = 3,
    RaiseEvent = 4,

    AsyncBegin = 5,
    InvokeCallback = 6,
    AsyncCallback = 7,
    AsyncEnd = 8,
    AsyncProgress = 9,
    AsyncCancel = 10
  }
}
