/*
 * Enumerations used as attribute values by the data items; the check-type switches in the version
 * and update-check items act only on REGKEY.
 */
namespace SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem
{
    public enum enumCheckType
    {
        NONE = 0,
        REGKEY = 1,
    }

    public enum enumCompareType
    {
        NONE = 0,
        VERSION = 1,
    }

    public enum enumPlatform
    {
        X86 = 0,
    }


    public enum enumYesNo
    {
        Yes = 0,
        No = 1,
    }

    public enum enumInstallFileType
    {
        Unknown=0,
        Zip=1,
        Exe=2,
    }
}
