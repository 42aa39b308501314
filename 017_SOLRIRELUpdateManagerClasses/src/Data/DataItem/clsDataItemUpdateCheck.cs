/*
 * Decides whether an offered version is installed by checking the local machine. A check item
 * carries a CheckType and, for registry checks, a CHECK_REGKEY child that describes the key, the
 * value name and the offered version. GetInstallState reads that registry value through
 * clsDataItemRegKey.TryReadRegistryItem and compares both as System.Version values.
 * clsDataItemCheckRegKey extends the registry key description with Value and CompareType
 * attributes, which are read before the inherited Key, Item and Platform.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using JALREFEN.Enumerations;
using Microsoft.Win32;
using PWUtil5;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemUpdateCheck : clsDataItemBase
    {
        #region Constructors
        public clsDataItemUpdateCheck(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, m_SupportedTypeList)
        {
        }
        static clsDataItemUpdateCheck()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();

            m_SupportedTypeList.Add("CHECK_REGKEY", new clsSupportedType(typeof(clsDataItemCheckRegKey), true, true));
        }
        #endregion Constructors

        #region Methodes
        /// <summary>
        /// Compares the version found in the registry with the check's Value. The result is
        /// ID_NEWER_VERSION_INSTALLED when the registry version is higher, ID_NOT_INSTALLED when there is
        /// no value, and ID_UNKNOWN for other check types or on any error, for example a non-version
        /// string.
        /// </summary>
        public static QuaneVelEnumUpdateInfoInstallState GetInstallState(clsDataItemUpdateCheck updatecheck)
        {
            QuaneVelEnumUpdateInfoInstallState ret = QuaneVelEnumUpdateInfoInstallState.ID_UNKNOWN;
            try
            {
                switch (updatecheck.CheckType)
                {
                    case enumCheckType.REGKEY:
                        {
                            // Takes the CHECK_REGKEY child. A missing registry key or value comes
                            // back as null and is reported as not installed.
                            var checkitem = updatecheck.GetItem<clsDataItemCheckRegKey>();
                            object regvalue = clsDataItemRegKey.TryReadRegistryItem(checkitem, null);
                            if (regvalue != null)
                            {
                                // Both strings must parse as versions: registry 2.1 against
                                // offered 2.0.5 gives newer installed. Missing parts count as
                                // lower, so installed 2.1 against offered 2.1.0 is older, not the
                                // same.
                                var installedver = new Version(regvalue.ToString());
                                var offeredver = new Version(checkitem.Value);
                                if (installedver == offeredver)
                                    ret = QuaneVelEnumUpdateInfoInstallState.ID_SAME_VERSION_INSTALLED;
                                else if (installedver > offeredver)
                                    ret = QuaneVelEnumUpdateInfoInstallState.ID_NEWER_VERSION_INSTALLED;
                                else
                                    ret = QuaneVelEnumUpdateInfoInstallState.ID_OLDER_VERSION_INSTALLED;
                            }
                            else
                                ret = QuaneVelEnumUpdateInfoInstallState.ID_NOT_INSTALLED;

                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                // Errors go to PWDebug.ShowError, and the method still returns a state instead of
                // throwing.
                PWDebug.ShowError(null, ex.Message);
            }
            return ret;
        }
        protected override void DoLoadData(XmlElement element)
        {
            // An absent CheckType loads as NONE, which yields ID_UNKNOWN.
            m_CheckType = GetAttributeValue(element, "CheckType", enumCheckType.NONE);
            base.DoLoadData(element);
        }
        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            base.WriteAttributes(wrt);
            // Written by enum name, so a missing CheckType is saved back as NONE.
            WriteAttributeValue(wrt, "CheckType", m_CheckType.ToString());
        }
        #endregion Methodes

        #region Properties
        public enumCheckType CheckType
        {
            get { return m_CheckType; }
        }
        #endregion Properties

        #region Fields
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        private enumCheckType m_CheckType;
        #endregion Fields
    }
    /// <summary>
    /// Registry key description used by update checks; it adds the offered version text in Value
    /// and a CompareType.
    /// </summary>
    public class clsDataItemCheckRegKey : clsDataItemRegKey
    {
        #region Constructors
        public clsDataItemCheckRegKey(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name)
        {
        }
        #endregion Constructors

        #region Service
        protected override void DoLoadData(XmlElement element)
        {
            // An absent CompareType keeps the enum default. An absent Value becomes empty, which
            // cannot parse as a version, so a found registry value then ends in ID_UNKNOWN.
            m_CompareType = GetAttributeValue(element, "CompareType", m_CompareType);
            m_Value = GetAttributeValue(element, "Value", "");
            // The inherited Key, Item and Platform attributes are read after these.
            base.DoLoadData(element);
        }
        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            base.WriteAttributes(wrt);
            WriteAttributeValue(wrt, "CompareType", m_CompareType.ToString());
            WriteAttributeValue(wrt, "Value", m_Value);
        }
        #endregion Service

        #region Properties
        public enumCompareType CompareType
        {
            get { return m_CompareType; }
        }
        public string Value
        {
            get { return m_Value; }
        }
        #endregion Properties

        #region Fields
        private enumCompareType m_CompareType;
        private string m_Value = "";
        #endregion Fields
    }
}
