/*
 * Message kinds for failures such as DTM deletion or moves, missing installs, invalid project
 * files and rejected scans.
 */
namespace PWDO_FDT
{
    internal enum enumMessage
    {
        DeleteDtmFailed,
        DtmNotInstalled,
        CatalogueEntryNotFound,
        InvalidProjectFile,
        UpdateTagNameFailed,
        CancelScanDtms,
        CloseUIFailed,
        NoConnection,
        ScanRequestRejected,
        MoveDtmFailed
    }
}
