/*
 * Format version of each kind of persisted data; values count independently per kind, so catalog,
 * list and topology data all sit at 1.
 */
namespace MelmeNix.Runtime.Persistence.Version300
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
    /// Item engineering data versions in ascending order; DtmItemEngineeringData above is 5, the
    /// FDT2-support step.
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
