/*
 * Declares small enumerations; each one's zero member, such as NONE, X86, Yes or Unknown, is the
 * value an unassigned field of that type holds.
 */
namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public enum enumCheckType { NONE = 0, REGKEY = 1 };
    public enum enumCompareType { NONE = 0, VERSION = 1 };
    public enum enumPlatform { X86 = 0 }
    public enum enumYesNo { Yes = 0, No = 1 };
    public enum enumInstallFileType { Unknown = 0, Zip = 1, Exe = 2 };
}
