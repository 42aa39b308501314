/*
 * Holds one string constant naming the DTM trace event source.
 */
namespace MelmeNix.Runtime
{
  public static class EventSources
  {
    public const string DtmTrace = "DTM Trace";
  }
}
