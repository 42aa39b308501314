/*
 * Declares parameterless Flush and Refresh, which the DTM, project and topology data interfaces
 * inherit.
 */
namespace MelmeNix.DtmRuntime.Data
{
  public interface IFlushable
  {
    void Flush();
    void Refresh();
  }
}
