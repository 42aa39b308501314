// Stand-in for the FDT common components: the purpose a frame application uses a DTM function for.
namespace Fdt.Dtm.Functions
{
    public enum ApplicationId
    {
        configure,

        // the FDT 1.2 application ids (FDTApplicationIdSchema, without their "fdt" prefix)
        OfflineParameterize,
        OnlineParameterize,
        Configuration,
        Observe,
        Diagnosis,
        OfflineCompare,
        OnlineCompare,
        AuditTrail,
        Force,
        AdjustSetValue,
        AssetManagement,
        Management,
        NetworkManagement,
        Identify,
        Calibration,
        MainOperation
    }
}
