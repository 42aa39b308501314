namespace MelmeNix.Runtime
{
    /// <summary>
    /// List item for an older-generation DTM, exposing its bus addresses and type information.
    /// </summary>
    public interface IFdt1DTMListItem : IDTMListItem
    {
        BusAddress[] BusAddresses { get; }

        ITypeInfoProviderFdt1 TypeInfoProviderFdt1 { get; }

        /// <summary>
        /// Adds a new DTM based on a selected type information provider and creates it's instance data (e.g. it's bus address etc.).
        /// The DTM still needs to be configured in case it has its own graphical user interface.
        /// </summary>
        /// <param name="fdtVersion">Requested fdt version the DTM shall support.</param>
        /// <param name="dtmState">Requested runtime state of the DTM.</param>
        /// <returns>Proxy interface to the DTM, or null in case of an error.</returns>
        IDTMProxy OpenDTM(FDTVersion fdtVersion, DTMStateMachineEnum dtmState, bool initNew);
    }
}
