/*
 * Install instruction node that may contain FILE children. After the base class loads those
 * children and the Id, DoLoadData reads the FileType, RequiresAdminRights, RequiresQuaneVelClose,
 * Stub and CmdLine attributes; WriteAttributes writes them back after the Id, and the File
 * property returns the FILE child lazily.
 */
using System.Xml;
using System.Collections.Generic;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemInstall : clsDataItemBase
    {
        #region Fields

        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        private clsDataItemFile m_File;

        private enumInstallFileType m_InstallFileType;
        private enumYesNo m_RequiresAdminRights = enumYesNo.No;
        private enumYesNo m_RequiresQuaneVelClose = enumYesNo.No;
        private string m_CmdLine = "";
        private string m_Stub = "";

        #endregion

        #region Ctor

        static clsDataItemInstall()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            m_SupportedTypeList.Add("FILE", new clsSupportedType(typeof(clsDataItemFile),
                true, true));
        }

        public clsDataItemInstall(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, m_SupportedTypeList)
        {
        }

        #endregion

        #region Save- and Load-Functions

        protected override void DoLoadData(XmlElement element)
        {
            // Each current value serves as its own default, so a missing or unparseable attribute
            // keeps the value from before, since ResetData does not reset these fields; enum names
            // are matched regardless of case.
            m_InstallFileType = GetAttributeValue(element, "FileType", m_InstallFileType);
            m_RequiresAdminRights = GetAttributeValue(element, "RequiresAdminRights",
                m_RequiresAdminRights);
            m_RequiresQuaneVelClose = GetAttributeValue(element, "RequiresQuaneVelClose",
                m_RequiresQuaneVelClose);
            m_Stub = GetAttributeValue(element, "Stub", m_Stub);
            m_CmdLine = GetAttributeValue(element, "CmdLine", m_CmdLine);
        }

        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            base.WriteAttributes(wrt);
            // The enum fields are always written because their names are never empty, while Stub
            // and CmdLine are left out when empty.
            WriteAttributeValue(wrt, "FileType", m_InstallFileType.ToString());
            WriteAttributeValue(wrt, "RequiresAdminRights", m_RequiresAdminRights.ToString());
            WriteAttributeValue(wrt, "RequiresQuaneVelClose", m_RequiresQuaneVelClose.ToString());
            WriteAttributeValue(wrt, "Stub", m_Stub);
            WriteAttributeValue(wrt, "CmdLine", m_CmdLine);
        }

        #endregion

        #region Properties

        public clsDataItemFile File
        {
            get
            {
                lock (LockObject)
                {
                    // Cached after the first read; GetItem creates and stores an empty FILE child
                    // if none exists, and that child is then saved with the node.
                    if (m_File == null)
                    {
                        m_File = this.GetItem<clsDataItemFile>();
                    }
                }
                return m_File;
            }
        }

        public string Stub
        {
            get { return m_Stub; }
        }

        public string CmdLine
        {
            get { return m_CmdLine; }
        }

        public enumInstallFileType InstallFileType
        {
            get { return m_InstallFileType; }
        }

        public enumYesNo RequiresAdminRights
        {
            get { return m_RequiresAdminRights; }
        }

        public enumYesNo RequiresQuaneVelClose
        {
            get { return m_RequiresQuaneVelClose; }
        }

        #endregion
    }
}
