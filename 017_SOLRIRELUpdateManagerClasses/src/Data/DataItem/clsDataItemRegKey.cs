/*
 * Describes a registry value by a full key path, a value name and a platform, loaded from and
 * saved to XML attributes. The static TryReadRegistryItem maps the path's hive name to a root key,
 * opens the rest of the path read-only and returns the named value, falling back to a default on
 * failure.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using JALREFEN.Enumerations;
using Microsoft.Win32;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemRegKey : clsDataItemBase
    {
        #region Constructors
        public clsDataItemRegKey(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, null)
        {
        }
        #endregion Constructors

        #region Methodes
        /// <summary>
        /// Splits only at the first backslash, so HKEY_CURRENT_USER\Software\A becomes the hive
        /// name plus Software\A.
        /// </summary>
        private static string[] GetPathParts(string path)
        {
            return path.Split("\\".ToCharArray(), 2);
        }
        public static object TryReadRegistryItem(clsDataItemRegKey dataitem, object defvalue)
        {
            object ret = defvalue;
            try
            {
                string[] pathparts = GetPathParts(dataitem.Key);
                RegistryKey regbase = null;
                // Hive names are matched exactly and case-sensitively, so short forms such as HKCU
                // or other casing reach the default branch.
                switch (pathparts[0])
                {
                    case "HKEY_CLASSES_ROOT":
                        regbase = Registry.ClassesRoot;
                        break;
                    case "HKEY_CURRENT_USER":
                        regbase = Registry.CurrentUser;
                        break;
                    case "HKEY_LOCAL_MACHINE":
                        { 
                            // Local-machine paths under Software\Classes are read through the
                            // classes root instead; for example,
                            // HKEY_LOCAL_MACHINE\Software\Classes\.txt opens .txt under
                            // ClassesRoot. If nothing follows the prefix, only the hive part
                            // remains and the key name becomes empty.
                            if ((pathparts.Length > 1) && (pathparts[1].StartsWith("Software\\Classes", StringComparison.OrdinalIgnoreCase)))
                            {
                                regbase = Registry.ClassesRoot;
                                pathparts[1] = pathparts[1].Remove(0, "Software\\Classes".Length);
                                if (0 < pathparts[1].Length)
                                    pathparts[1] = pathparts[1].TrimStart("\\".ToCharArray());
                                if (string.IsNullOrEmpty(pathparts[1]))
                                    pathparts = new string[1] { pathparts[0] };
                            }
                            else
                                regbase = Registry.LocalMachine;
                            break;
                        }
                    case "HKEY_USERS":
                        regbase = Registry.Users;
                        break;
                    default:
                        // This exception is caught below, so an unknown hive returns defvalue.
                        throw new Exception("Invalid Registry Path");
                }
                string keyname = "";
                if (pathparts.Length > 1)
                    keyname = String.Join("\\", pathparts, 1, pathparts.Length - 1);
                // Opened read-only; a missing key leaves defvalue as the result.
                RegistryKey regkey = regbase.OpenSubKey(keyname, false);
                if (regkey != null)
                    ret = regkey.GetValue(dataitem.Item, null);
            }
            catch { }
            return ret;
        }
        protected override void DoLoadData(XmlElement element)
        {
            // Absent attributes keep the current values, which are empty strings and the enum
            // default on a new item.
            m_Key = GetAttributeValue(element, "Key", m_Key);
            m_Item = GetAttributeValue(element, "Item", m_Item);
            m_Platform = GetAttributeValue(element, "Platform", m_Platform);
        }
        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            base.WriteAttributes(wrt);
            WriteAttributeValue(wrt, "Key", m_Key);
            WriteAttributeValue(wrt, "Item", m_Item);
            WriteAttributeValue(wrt, "Platform", m_Platform.ToString());
        }
        #endregion Methodes

        #region Properties
        public string Key
        {
            get { return m_Key; }
        }
        public string Item
        {
            get { return m_Item; }
        }
        public enumPlatform Platform
        {
            get { return m_Platform; }
        }
        #endregion Properties

        #region Fields
        private string m_Key = "";
        private string m_Item = "";
        private enumPlatform m_Platform;
        #endregion Fields
    }
}
