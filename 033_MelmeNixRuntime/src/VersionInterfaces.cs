using System;

namespace MelmeNix.Runtime
{
    /// <summary>Type information of an FDT 2 device type.</summary>
    public interface ITypeInfoProviderFdt2 : ITypeInfoProvider
    {
        /// <summary>The FDT 2 type information of the device type.</summary>
        Fdt.Dtm.TypeInfo Fdt2TypeInfo { get; }

        /// <summary>The DTM of the device type, where it is installed and how it starts.</summary>
        Fdt.Dtm.DynamicClassReference DtmRef { get; }

        Guid DtmTypeId { get; }

        string DtmInitData { get; }

        string DtmRootPath { get; }

        System.Collections.ObjectModel.ReadOnlyCollection<Fdt.Deployment.DtmUiManifest> DtmUiManifests { get; }

        Fdt.Dtm.Functions.StaticFunctionInfo StaticFunctionInfo { get; }
    }

    /// <summary>Type information of an FDT 3 device type.</summary>
    public interface ITypeInfoProviderFdt3 : ITypeInfoProvider
    {
        /// <summary>The FDT 3 type information of the device type.</summary>
        Fdt.Dtm.TypeInfo Fdt3TypeInfo { get; }

        /// <summary>The DTM of the device type, where it is installed and how it starts.</summary>
        Guid DtmTypeId { get; }

        Fdt.Dtm.DynamicClassReference DtmRef { get; }

        string DtmRootPath { get; }

        string DtmInitData { get; }

        Fdt.Dtm.Functions.StaticFunctionInfo StaticFunctionInfo { get; }

        System.Collections.Generic.IEnumerable<Fdt.Deployment.DtmWebUiManifest> DtmWebUiManifests { get; }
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
        Fdt.Dtm.DtmInfo DtmInfoFdt2 { get; }

        // (FDT 2 runtime: what its type info provider takes from the catalog; the catalog's entry has them)
        Fdt.Dtm.DynamicClassReference DtmRefFdt2 { get; }

        Guid DtmTypeId { get; }

        string DtmInitData { get; }

        string DtmRootPath { get; }

        IUiManifestEntryFdt2[] UiManifests { get; }
    }

    /// <summary>Catalog entry of a DTM: FDT 3 information.</summary>
    public interface IDtmInfoEntryFdt3
    {
        Fdt.Dtm.DtmInfo DtmInfoFdt3 { get; }

        // (FDT 3 runtime: what its type info provider takes from the catalog; the catalog's entry has them)
        Fdt.Dtm.DynamicClassReference DtmRefFdt3 { get; }

        Fdt.Dtm.DynamicClassReference DtmInfoBuilderRefFdt3 { get; }

        Guid DtmTypeId { get; }

        string DtmInitData { get; }

        string DtmRootPath { get; }

        IUiManifestEntryFdt3[] WebUiManifests { get; }
    }

    /// <summary>Catalog entry of a device type: FDT 2 information.</summary>
    public interface IDeviceTypeInfoEntryFdt2
    {
        /// <summary>(FDT 2 runtime) The static functions of the device type (the catalog's entry has them).</summary>
        Fdt.Dtm.Functions.StaticFunctionInfo StaticFunctionInfoFdt2 { get; }
    }

    /// <summary>Catalog entry of a device type: FDT 3 information.</summary>
    public interface IDeviceTypeInfoEntryFdt3
    {
        /// <summary>(FDT 3 runtime) The static functions of the device type (the catalog's entry has them).</summary>
        Fdt.Dtm.Functions.StaticFunctionInfo StaticFunctionInfoFdt3 { get; }
    }

    /// <summary>A user interface an FDT 2 DTM declares in its manifest.</summary>
    public interface IUiManifestEntryFdt2
    {
        Fdt.Deployment.DtmUiManifest DtmUiManifest { get; }
    }

    /// <summary>A (web) user interface an FDT 3 DTM declares in its manifest.</summary>
    public interface IUiManifestEntryFdt3
    {
        Fdt.Deployment.DtmWebUiManifest DtmWebUiManifest { get; }
    }
}

namespace MelmeNix.Runtime
{
    /// <summary>A DTM list item of an FDT 2 DTM: it starts asynchronously.</summary>
    public interface IFdt2DTMListItem : IDTMListItem
    {
        bool WaitForRunningState();
    }

    /// <summary>A DTM list item of an FDT 3 DTM: it starts asynchronously.</summary>
    public interface IFdt3DtmListItem : IDTMListItem
    {
        bool WaitForRunningState();
    }
}
