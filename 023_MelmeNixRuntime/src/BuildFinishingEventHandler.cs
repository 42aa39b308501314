/*
 * Delegate signature for handlers receiving a catalog dataset and found device-type arguments.
 */
namespace MelmeNix.Runtime
{
  internal delegate void BuildFinishingEventHandler(
    object sender, DTMCatalogDataset dtmCatalogDataset, Fdt12xFoundDtmDeviceTypesEventArgs args);
}
