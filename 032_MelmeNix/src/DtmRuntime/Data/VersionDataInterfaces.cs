using System;

namespace MelmeNix.DtmRuntime.Data
{
    /// <summary>The DTM data's members for FDT 1.2 DTMs.</summary>
    public interface IDtmDataFdt1
    {
        /// <summary>The bus addresses of an FDT 1.2 DTM (from its parameter document).</summary>
        MelmeNix.Runtime.BusAddress[] BusAddressFdt1 { get; set; }
    }

    /// <summary>The DTM data's members for FDT 2 DTMs.</summary>
    public interface IDtmDataFdt2
    {
        void SetFdt2BusAddress(Guid protocolId, Fdt.Dtm.Network.AddressInfo address);

        Fdt.Dtm.Network.AddressInfo GetFdt2BusAddress(Guid protocolId);
    }

    /// <summary>The DTM data's members for FDT 3 DTMs.</summary>
    public interface IDtmDataFdt3
    {
        void SetFdt3BusAddress(Guid protocolId, Fdt.Dtm.Network.AddressInfo address);

        Fdt.Dtm.Network.AddressInfo GetFdt3BusAddress(Guid protocolId);
    }
}
