/*
 * Collects the XML element names used by the update manager's data files in one place.
 */
using SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data
{
    /// <summary>
    /// The values are the literal element names as they appear in the XML; the data items use
    /// constants with these names both in XmlRoot attributes and as keys of their supported-type
    /// tables, so changing a value affects the serialized element name and those lookups together.
    /// </summary>
    public class clsDataFileConsts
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
        public const string CELEMENT_VERSIONINFO_VERSION = "VERSIONINFO_VERSION";
        public const string CELEMENT_VERSIONINFO_DATE = "VERSIONINFO_DATE";
        public const string CELEMENT_REGKEY = "REGKEY";
        public const string CELEMENT_DTM = "DTM";
        public const string CELEMENT_LOCALSTATE = "LOCALSTATE";
    }
}
