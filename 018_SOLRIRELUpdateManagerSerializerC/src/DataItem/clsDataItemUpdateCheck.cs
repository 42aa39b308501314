/*
 * Decides whether the software described by an UPDATECHECK element is installed, and in which
 * version compared with the offered one. The element carries a CheckType attribute and a
 * registry-key check child, which is registered under a literal key in the static type table.
 * GetInstallState reads the key's current value through clsDataItemRegKey.TryReadRegistryItem and
 * compares it with the child's Value using System.Version ordering. A null read means not
 * installed.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using PWUtil5;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem
{
    [XmlRoot(ElementName = CELEMENT_UPDATECHECK)]
    public class clsDataItemUpdateCheck : clsDataItemBase
    {

        static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        static clsDataItemUpdateCheck()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            // Registered under a literal key rather than one of the shared element-name constants.
            m_SupportedTypeList.Add("CHECK_REGKEY", new clsSupportedType(typeof(clsDataItemCheckRegKey), true, true));
        }

        /// <summary>
        /// Reads the installed version from the registry and compares it with the offered one, e.g.
        /// installed 4.5 against offered 4.0 gives ID_NEWER_VERSION_INSTALLED.
        /// </summary>
        public static QuaneVelEnumUpdateInfoInstallState GetInstallState(clsDataItemUpdateCheck updatecheck)
        {

            // Remains ID_UNKNOWN unless a REGKEY comparison finishes; a null updatecheck throws
            // inside the try, is reported, and also leaves ID_UNKNOWN.
            QuaneVelEnumUpdateInfoInstallState ret = QuaneVelEnumUpdateInfoInstallState.ID_UNKNOWN;
            try
            {
                // Any check type other than REGKEY leaves the result at ID_UNKNOWN.
                switch (updatecheck.CheckType)
                {
                    case enumCheckType.REGKEY:
                        {
                            var checkitem = updatecheck.GetItem<clsDataItemCheckRegKey>();
                            var regvalue = clsDataItemRegKey.TryReadRegistryItem(checkitem);

                            // Any null result from the registry read is taken to mean the product
                            // is not installed.
                            if (regvalue != null)
                            {
                                // Both strings must parse as a Version; a malformed value throws,
                                // is reported, and the result stays ID_UNKNOWN.
                                Version installedver = new Version(regvalue.ToString());
                                Version offeredver = new Version(checkitem.Value);

                                // Version compares field by field, so "4.5" and "4.5.0" are not
                                // equal: the unset build of "4.5" counts as -1, which makes it the
                                // older of the two.
                                if (installedver == offeredver)
                                {
                                    ret = QuaneVelEnumUpdateInfoInstallState.ID_SAME_VERSION_INSTALLED;
                                }
                                else
                                {
                                    // Example: installed 4.10 against offered 4.9 counts as newer,
                                    // because components compare as numbers, not as text.
                                    if (installedver > offeredver)
                                    {
                                        ret = QuaneVelEnumUpdateInfoInstallState.ID_NEWER_VERSION_INSTALLED;
                                    }
                                    else
                                    {
                                        ret = QuaneVelEnumUpdateInfoInstallState.ID_OLDER_VERSION_INSTALLED;
                                    }
                                }
                            }
                            else
                            {
                                ret = QuaneVelEnumUpdateInfoInstallState.ID_NOT_INSTALLED;
                            }
                        }
                        break;
                }
                
            }
            catch (Exception ex)
            {

                // The error is shown and not rethrown, so callers receive ID_UNKNOWN instead of an
                // exception.
                PWDebug.ShowError(null, ex.Message);
            }
            return ret;
        }

        enumCheckType m_CheckType;


        public clsDataItemUpdateCheck()
            : base(m_SupportedTypeList)
        {
        }

        public clsDataItemUpdateCheck(string name)
            : base(name, m_SupportedTypeList)
        {
        }

        /// <summary>
        /// Serialized as an attribute by enum member name; when the attribute is absent the field
        /// keeps its default, NONE.
        /// </summary>
        [XmlAttribute]
        public enumCheckType CheckType
        {
            get { return m_CheckType; }
            set { m_CheckType = value; }
        }



    }
}
