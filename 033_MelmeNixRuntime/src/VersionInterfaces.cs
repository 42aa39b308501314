using System;

namespace MelmeNix.Runtime
{
    /// <summary>Type information of an FDT 2 device type.</summary>
    public interface ITypeInfoProviderFdt2 : ITypeInfoProvider
    {
    }

    /// <summary>Type information of an FDT 3 device type.</summary>
    public interface ITypeInfoProviderFdt3 : ITypeInfoProvider
    {
    }

    /// <summary>The DTM list's members for FDT 2 DTMs.</summary>
    public interface IDtmListFdt2
    {
    }

    /// <summary>The DTM list's members for FDT 3 DTMs.</summary>
    public interface IDtmListFdt3
    {
    }

    /// <summary>Catalog entry of a DTM: FDT 2 information.</summary>
    public interface IDtmInfoEntryFdt2
    {
    }

    /// <summary>Catalog entry of a DTM: FDT 3 information.</summary>
    public interface IDtmInfoEntryFdt3
    {
    }

    /// <summary>Catalog entry of a device type: FDT 2 information.</summary>
    public interface IDeviceTypeInfoEntryFdt2
    {
    }

    /// <summary>Catalog entry of a device type: FDT 3 information.</summary>
    public interface IDeviceTypeInfoEntryFdt3
    {
    }

    /// <summary>A user interface an FDT 2 DTM declares in its manifest.</summary>
    public interface IUiManifestEntryFdt2
    {
    }

    /// <summary>A (web) user interface an FDT 3 DTM declares in its manifest.</summary>
    public interface IUiManifestEntryFdt3
    {
    }
}
