/*
 * Version numbers for each kind of persisted data; each number counts per kind, so several kinds
 * share version 1.
 */
namespace MelmeNix.Runtime.Persistence.Version2x
{
    static class PersistentDataVersion
    {
        public const int DtmCatalogData            = 1;
        public const int ProjectEngineeringData    = 2;

        public const int DtmListEngineeringData    = 1;
        public const int TopologyEngineeringData   = 1;

        public const int DtmTopologyNodeEngineeringData        = 1;
        public const int CommChannelNodeEngineeringData        = 2;
        public const int DtmItemEngineeringData                = 5;

        public const int CustomAttributesData      = 1;
    }

    /// <summary>
    /// Successive DTM item engineering data versions from 1 to 5; the newest, 5, equals
    /// DtmItemEngineeringData above.
    /// </summary>
    static class PersistentDtmItemEngineeringDataVersion
    {
        internal const int InitialVersion = 1;
        internal const int EngineeringDataWithBusAddress = 2;
        internal const int EngineeringDataWithBusAddressArray = 3;
        internal const int EngineeringDataWithFdtVersion = 4;
        internal const int EngineeringDataWithFDT2Support = 5;
    }
}
