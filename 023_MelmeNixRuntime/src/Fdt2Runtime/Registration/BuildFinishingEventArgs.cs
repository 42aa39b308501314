/*
 * Event arguments that pair a catalog dataset with its found type infos. Both are set once by the
 * constructor and exposed read-only to other classes.
 */
using System;
using Fdt;
using Fdt.Dtm;

namespace MelmeNix.Runtime.Fdt2Runtime.Registration
{
  internal sealed class BuildFinishingEventArgs : EventArgs
  {
    public BuildFinishingEventArgs(DTMCatalogDataset dtmCatalogDataset, FdtList<TypeInfo> typeInfos)
    {
      // Both references are stored as given, with no copy and no null check.
      DtmCatalogDataset = dtmCatalogDataset;
      FoundDtmDeviceTypeInfos = typeInfos;
    }

    public DTMCatalogDataset DtmCatalogDataset { get; private set; }

    public FdtList<TypeInfo> FoundDtmDeviceTypeInfos { get; private set; }
  }
}
