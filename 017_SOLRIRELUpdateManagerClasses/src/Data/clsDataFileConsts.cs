/*
 * Gathers element names for the update manager's data file as string constants. Because they are
 * const, their values are copied into any assembly that uses them at compile time, so changing a
 * name means rebuilding those assemblies as well.
 */
namespace SOLRIREL.UpdateManager.Classes.Data
{
    public static class clsDataFileConsts
    {
        public const string CELEMENT_PWUPDATEMANAGER = "PWUPDATEMANAGER";

        public const string CELEMENT_SERVER = "SERVER";
        public const string CELEMENT_DOWNLOADITEM = "DOWNLOADITEM";
        public const string CELEMENT_INSTALLITEM = "INSTALLITEM";
        public const string CELEMENT_LOCALINSTALLITEM = "LOCALINSTALLITEM";

        public const string CELEMENT_COMPONENT = "COMPONENT";
        public const string CELEMENT_VERSION = "VERSION";
        public const string CELEMENT_DESCRIPTION = "DESCRIPTION";

        public const string CELEMENT_INSTALL = "INSTALL";
        public const string CELEMENT_UPDATECHECK = "UPDATECHECK";
        public const string CELEMENT_FILE = "FILE";
        public const string CELEMENT_TEXT = "TEXT";
        /// <summary>
        /// The VERSIONINFO_ prefix gives these two names their own spelling, separate from the
        /// plain VERSION element declared above.
        /// </summary>
        public const string CELEMENT_VERSIONINFO_VERSION = "VERSIONINFO_VERSION";
        public const string CELEMENT_VERSIONINFO_DATE = "VERSIONINFO_DATE";
        public const string CELEMENT_REGKEY = "REGKEY";

        public const string CELEMENT_LOCALSTATE = "LOCALSTATE";
    }
}
