/*
 * Defines the update-manager data files and a set of data items, all stored as XML. XmlSerializer
 * handles each object's own attributes, while child items go through the base class's LoadData and
 * SaveData. Those methods keep the children in an item list, filtered by a per-class table of
 * supported element names. FactoryLoadFromFile parses a file, deserializes its root, and then
 * passes each child of the matching root element to LoadData. SaveDataToFile runs the same steps
 * in reverse and records the path it wrote. Registry items can read a value from the Windows
 * registry, given a path that starts with a hive name.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.XPath;
using SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem;
using JALREFEN.Enumerations;
using PWUtil5;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data
{
    namespace DataFile
    {
        /// <summary>
        /// Base for XML files whose root element holds child data items. The concrete subclasses
        /// differ only in the supported-type table they hand to the base constructor.
        /// </summary>
        public abstract class clsDataFileBase : DataItem.clsDataItemBase
        {

            internal const string CFILEEXTENSION = ".pwupd";
            private const string CLASTUPDATE = "LastUpdate";

            #region "static Methods"

            /// <summary>
            /// Deserializes the root element into T, then loads child items separately, because
            /// ItemList is ignored by XmlSerializer. T needs a public parameterless constructor,
            /// since XmlSerializer creates the instance.
            /// </summary>
            public static T FactoryLoadFromFile<T>(string filename) where T : clsDataFileBase
            {
                T result = null;
                XmlDocument doc = new XmlDocument();
                // With no resolver, external resources such as DTDs referenced by the file are not
                // fetched while it is loaded.
                doc.XmlResolver = null;
                doc.Load(filename);
                // Only the root element's XML is deserialized, so the XML declaration is skipped.
                // This step fills only serializer-mapped members such as Id and the LastUpdate
                // attribute.
                using (StringReader strreader = new StringReader(doc.DocumentElement.OuterXml))
                {
                    XmlSerializer serializer = new XmlSerializer(typeof(T));
                    result = serializer.Deserialize(strreader) as T;
                }

                // Picks the same root name XmlSerializer uses: the XmlRoot ElementName when T has
                // one, otherwise the class name. For example, clsDataFileInstallItem gives
                // "PWUPDATEMANAGER" and clsDataFileServer gives "clsDataFileServer".
                string targetelement = typeof(T).Name;
                foreach (object iter in typeof(T).GetCustomAttributes(typeof(XmlRootAttribute), true))
                {
                    XmlRootAttribute attitem = iter as XmlRootAttribute;
                    if (attitem != null)
                    {
                        targetelement = attitem.ElementName;
                        break;
                    }
                }

                // Only top-level document nodes are compared. If none has the expected name, no
                // child items are loaded, but Filename is still set.
                foreach (XmlNode itemnode in doc.ChildNodes)
                {
                    if (itemnode.Name == targetelement)
                    {
                        foreach (XmlNode childnode in itemnode.ChildNodes)
                        {
                            // LoadData silently skips children whose names are not in the
                            // supported table, including text and comment nodes.
                            result.LoadData(childnode);
                        }
                        break;
                    }
                }
                // Filename is assigned after loading. LocalFile is not touched here and stays
                // false.
                result.Filename = filename;
                return result;
            }
            #endregion
            #region "Constructors"

            /// <summary>
            /// Subclasses pass their own static table, so every instance of one subclass shares the
            /// same table object.
            /// </summary>
            public clsDataFileBase(Dictionary<string, clsSupportedType> supportedtypelist)
                : base(supportedtypelist)
            {
            }
            #endregion


            #region "Member Variabeln"
            private string m_Filename = "";

            #endregion

            /// <summary>
            /// A data file is keyed by its path rather than by Id or type name. The key is an empty
            /// string until the file has been loaded or saved.
            /// </summary>
            [XmlIgnore()]
            public override string Hashkey
            {
                get { return this.m_Filename; }
            }


            [XmlIgnore()]
            public string Filename
            {
                get { return this.m_Filename; }
                set { this.m_Filename = value; }
            }
            private bool m_LocalFile;
            [XmlIgnore()]
            public bool LocalFile
            {
                get { return this.m_LocalFile; }
                set { this.m_LocalFile = value; }
            }
            /// <summary>
            /// Writes this object and its item tree to filename, or to the stored Filename when the
            /// argument is null or empty. One of the two must name a path.
            /// </summary>
            public void SaveDataToFile(string filename = null)
            {
                if (string.IsNullOrEmpty(filename))
                {
                    filename = this.m_Filename;
                }
                XmlDocument doc = new XmlDocument();
                XmlDeclaration xmldecl = doc.CreateXmlDeclaration("1.0", "utf-8", null);
                // The document is still empty, so DocumentElement is null and the declaration
                // becomes its first node. The serialized root is then appended after it.
                doc.InsertBefore(xmldecl, doc.DocumentElement);
                XPathNavigator navigator = doc.CreateNavigator();
                using (XmlWriter writer = navigator.AppendChild())
                {
                    XmlSerializer serializer = new XmlSerializer(this.GetType());
                    // An empty namespace list keeps the xmlns:xsi and xmlns:xsd declarations off
                    // the root element.
                    serializer.Serialize(writer, this, new XmlSerializerNamespaces(new XmlQualifiedName[] { XmlQualifiedName.Empty }));
                    // Closing the writer completes the appended root element in the document,
                    // which must happen before SaveData looks for it.
                    writer.Close();
                }

                // The last child node is the root element just written, after the declaration.
                // SaveData appends the child items into it.
                this.SaveData(doc.ChildNodes[doc.ChildNodes.Count - 1]);

                doc.Save(filename);
                // The stored path changes only after Save returns, so a save that throws leaves
                // the previous Filename in place.
                this.m_Filename = filename;
                clsFile.AllowAllAccess(filename);
            }
        }

        /// <summary>
        /// Has no XmlRoot attribute, so its root element is named after the class. It accepts
        /// LOCALSTATE and DOWNLOADITEM children.
        /// </summary>
        public class clsDataFileDownloadItem : clsDataFileBase
        {
            #region "Member Variabeln"
            private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
            #endregion


            #region "Constructors"
            static clsDataFileDownloadItem()
            {
                // The keys are the element names LoadData accepts. A saved file loads back only if
                // each key equals the element name the serializer writes for that type.
                m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
                // The arguments are type, remotesupported and localsupported, so LOCALSTATE is
                // marked as local only. Loading and saving read only the Type.
                m_SupportedTypeList.Add("LOCALSTATE", new clsSupportedType(typeof(clsDataItemLocalState), false, true));
                m_SupportedTypeList.Add("DOWNLOADITEM", new clsSupportedType(typeof(clsDataItemDownloadItem), true, true));
            }
            public clsDataFileDownloadItem()
                : base(m_SupportedTypeList)
            {
            }
            #endregion
        }

        /// <summary>
        /// Uses the root name "PWUPDATEMANAGER", which FactoryLoadFromFile also reads from this
        /// attribute to find the children.
        /// </summary>
        [XmlRoot(ElementName = "PWUPDATEMANAGER")]
        public class clsDataFileInstallItem : clsDataFileBase
        {
            #region "Member Variabeln"
            private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
            #endregion


            #region "Constructors"
            static clsDataFileInstallItem()
            {
                m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
                m_SupportedTypeList.Add("INSTALLITEM", new clsSupportedType(typeof(clsDataItemInstallItem), true, true));
            }
            public clsDataFileInstallItem()
                : base(m_SupportedTypeList)
            {
            }
            #endregion
        }

        /// <summary>
        /// Holds LOCALINSTALLITEM children. Its root element is named after the class.
        /// </summary>
        public class clsDataFileLocalInstallItem : clsDataFileBase
        {
            #region "Member Variabeln"
            private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
            #endregion


            #region "Constructors"
            static clsDataFileLocalInstallItem()
            {
                m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
                m_SupportedTypeList.Add("LOCALINSTALLITEM", new clsSupportedType(typeof(clsDataItemLocalInstallItem), true, true));
            }
            public clsDataFileLocalInstallItem()
                : base(m_SupportedTypeList)
            {
            }
            #endregion
        }

        /// <summary>
        /// Holds a SERVER entry and LOCALSTATE entries. Its root element is named after the class.
        /// </summary>
        public class clsDataFileServer : clsDataFileBase
        {
            #region "Member Variabeln"
            private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
            #endregion


            #region "Constructors"
            static clsDataFileServer()
            {
                m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
                m_SupportedTypeList.Add("LOCALSTATE", new clsSupportedType(typeof(clsDataItemLocalState), false, true));
                m_SupportedTypeList.Add("SERVER", new clsSupportedType(typeof(clsDataItemServer), true, true));
            }
            public clsDataFileServer()
                : base(m_SupportedTypeList)
            {
            }
            #endregion
        }
    }



    namespace DataItem
    {
        /// <summary>
        /// Registry location given as a full path (Key) plus a value name (Item). The parameterless
        /// constructor leaves it without an item list.
        /// </summary>
        [XmlRoot(ElementName = CELEMENT_REGKEY)]
        public class clsDataItemRegKey : clsDataItemBase
        {
            private string m_Key = "";
            private string m_Item = "";

            private enumPlatform m_Platform;
            #region "static Methods"

            /// <summary>
            /// Splits at the first backslash only, giving at most two parts. For example,
            /// "HKEY_CURRENT_USER\Software\A\B" becomes "HKEY_CURRENT_USER" and "Software\A\B".
            /// </summary>
            private static string[] GetPathParts(string path)
            {
                return path.Split("\\".ToCharArray(), 2);
            }

            /// <summary>
            /// Returns the registry value, or defvalue when the hive is unknown, the subkey is
            /// missing, or any call throws. Every exception is swallowed by the empty catch.
            /// </summary>
            public static object TryReadRegistryItem(clsDataItemRegKey dataitem, object defvalue = null)
            {
                object result = defvalue;
                try
                {
                    string[] pathparts = GetPathParts(dataitem.Key);
                    Microsoft.Win32.RegistryKey firstkey = null;
                    // The hive match is ordinal and case-sensitive, so a lowercase hive name falls
                    // through to the default branch.
                    switch (pathparts[0])
                    {
                        case "HKEY_CLASSES_ROOT":
                            {
                                firstkey = Microsoft.Win32.Registry.ClassesRoot;
                                break;
                            }
                        case "HKEY_CURRENT_USER":
                            {
                                firstkey = Microsoft.Win32.Registry.CurrentUser;
                                break;
                            }
                        case "HKEY_LOCAL_MACHINE":
                            {
                                // A path under HKLM\Software\Classes is read through ClassesRoot
                                // instead. For example, "HKEY_LOCAL_MACHINE\Software\Classes\.txt"
                                // opens ".txt" under ClassesRoot.
                                if (1 < pathparts.Length && pathparts[1].StartsWith("Software\\Classes", StringComparison.OrdinalIgnoreCase))
                                {
                                    firstkey = Microsoft.Win32.Registry.ClassesRoot;
                                    pathparts[1] = pathparts[1].Remove(0, "Software\\Classes".Length);
                                    if (0 < pathparts[1].Length)
                                    {
                                        pathparts[1] = pathparts[1].TrimStart("\\".ToCharArray());
                                    }
                                    // When nothing is left after the prefix, the array shrinks to
                                    // the hive name alone, so the path below becomes an empty
                                    // string.
                                    if (string.IsNullOrEmpty(pathparts[1]))
                                    {
                                        pathparts = new string[] { pathparts[0] };
                                    }
                                }
                                else
                                {
                                    firstkey = Microsoft.Win32.Registry.LocalMachine;
                                }
                                break;
                            }
                        case "HKEY_USERS":
                            {
                                firstkey = Microsoft.Win32.Registry.Users;
                                break;
                            }
                        default:
                            {
                                // This throw happens inside the try block, so the caller gets
                                // defvalue rather than an exception.
                                throw new Exception("Invalid Registry Path");
                            }
                    }

                    string path = "";
                    if (pathparts.Length > 1)
                    {
                        path = string.Join("\\", pathparts, 1, pathparts.Length - 1);
                    }
                    // The key is opened read-only. OpenSubKey returns null for a missing subkey,
                    // which leaves defvalue as the result.
                    Microsoft.Win32.RegistryKey key = firstkey.OpenSubKey(path, false);
                    if (key != null)
                    {
                        // If the key exists but has no value named Item, GetValue returns null,
                        // and null replaces defvalue.
                        result = key.GetValue(dataitem.Item);
                    }
                }
                catch
                {
                }
                return result;
            }

            #endregion

            #region "Constructors"

            public clsDataItemRegKey()
            {
            }

            public clsDataItemRegKey(string name)
                : base(name, null)
            {
            }

            #endregion


            /// <summary>
            /// Full registry path whose first segment is a hive name such as HKEY_LOCAL_MACHINE.
            /// </summary>
            [XmlAttribute]
            public string Key
            {
                get { return this.m_Key; }
                set { this.m_Key = value; }
            }
            /// <summary>
            /// Name of the value read under Key. An empty string selects the key's default value.
            /// </summary>
            [XmlAttribute]
            public string Item
            {
                get { return this.m_Item; }
                set { this.m_Item = value; }
            }


            [XmlAttribute]
            public enumPlatform Platform
            {
                get { return this.m_Platform; }
                set { this.m_Platform = value; }
            }
        }


        /// <summary>
        /// Adds an expected Value and a CompareType to a registry location. No comparison is
        /// performed in this class itself.
        /// </summary>
        [XmlRoot(ElementName = "CHECK_REGKEY")]
        public class clsDataItemCheckRegKey : clsDataItemRegKey
        {
            #region "Member Variabeln"
            private string m_Value = "";

            private enumCompareType m_CompareType;
            #endregion

            #region "Constructors"

            public clsDataItemCheckRegKey()
            {
            }

            public clsDataItemCheckRegKey(string name)
                : base(name)
            {
            }
            #endregion


            [XmlAttribute]
            public enumCompareType CompareType
            {
                get { return this.m_CompareType; }
                set { this.m_CompareType = value; }
            }
            [XmlAttribute]
            public string Value
            {
                get { return this.m_Value; }
                set { this.m_Value = value; }
            }
        }

        /// <summary>
        /// Component entry whose only own data is an update-info type enum, stored as an attribute.
        /// </summary>
        [XmlRoot(ElementName = "COMPONENT")]
        public class clsDataItemComponent : clsDataItemBase
        {

            #region "Constructors"

            public clsDataItemComponent()
            {
            }
            #endregion

            #region "Member Variabeln"
            private QuaneVelEnumUpdateInfoType m_Type;
            #endregion

            [XmlAttribute()]
            public QuaneVelEnumUpdateInfoType Type
            {
                get { return this.m_Type; }
                set { this.m_Type = value; }
            }
        }

        /// <summary>
        /// Description block that may hold FILE and TEXT children. Both table entries use the
        /// default flags.
        /// </summary>
        [XmlRoot(ElementName = "DESCRIPTION")]
        public class clsDataItemDescription : clsDataItemBase
        {
            private static Dictionary<string, clsSupportedType> m_SupportedTypeList;

            static clsDataItemDescription()
            {
                m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
                m_SupportedTypeList.Add("FILE", new clsSupportedType(typeof(clsDataItemFile)));
                m_SupportedTypeList.Add("TEXT", new clsSupportedType(typeof(clsDataItemText)));
            }

            public clsDataItemDescription()
                : base(m_SupportedTypeList)
            {
            }

            public clsDataItemDescription(string name)
                : base(name, m_SupportedTypeList)
            {
            }
        }

        /// <summary>
        /// Download entry that can hold local state, files, texts and an install item. There is no
        /// parameterless constructor here, so instances are built with a name.
        /// </summary>
        public class clsDataItemDownloadItem : clsDataItemBase
        {
            private const string CCAPTION = "Caption";
            private const string CVENDOR = "Vendor";

            private const string CLASTUPDATE = "LastUpdate";

            private static Dictionary<string, clsSupportedType> m_SupportedTypeList;

            static clsDataItemDownloadItem()
            {
                m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
                m_SupportedTypeList.Add("LOCALSTATE", new clsSupportedType(typeof(clsDataItemLocalState), false, true));
                m_SupportedTypeList.Add("FILE", new clsSupportedType(typeof(clsDataItemFile), true, true));
                m_SupportedTypeList.Add("TEXT", new clsSupportedType(typeof(clsDataItemText), true, true));
                m_SupportedTypeList.Add("INSTALLITEM", new clsSupportedType(typeof(clsDataItemInstallItem), false, true));
            }

            #region "Member Variabeln"

            private string m_Caption = "";


            /// <summary>
            /// Not used: LastUpdate returns the base field, where the value parsed from the
            /// attribute lands.
            /// </summary>
            private DateTime? m_LastUpdate = null;

            private string m_Vendor = "";
            private string m_LocalFileId;
            private clsDataItemInstallItem m_InstallItem;
            private clsDataItemLocalInstallItem m_LocalInstallItem;
            #endregion

            #region "Constructors"

            public clsDataItemDownloadItem(string name)
                : base(name, m_SupportedTypeList)
            {

            }
            #endregion

            /// <summary>
            /// Clears the cached child references along with the list, so the next InstallItem read
            /// searches the list again instead of returning an item that was removed.
            /// </summary>
            protected override void ResetData()
            {
                base.ResetData();
                lock (LockObject)
                {
                    this.m_InstallItem = null;
                    this.m_LocalInstallItem = null;
                }
            }

            public string Caption
            {
                get { return this.m_Caption; }
            }
            /// <summary>
            /// Lazily finds the first install item in the list. If there is none, GetItem creates
            /// an empty one and adds it to the list, so just reading this property adds an
            /// INSTALLITEM that SaveData will later write.
            /// </summary>
            public clsDataItemInstallItem InstallItem
            {
                get
                {
                    lock (LockObject)
                    {
                        if (this.m_InstallItem == null)
                        {
                            this.m_InstallItem = this.GetItem<clsDataItemInstallItem>();
                        }
                    }
                    return m_InstallItem;
                }
            }
            public DateTime? LastUpdate
            {
                get
                {
                    return base.LastUpdate;
                }
            }
            public string Vendor
            {
                get
                {
                    return m_Vendor;
                }
            }
            public string LocalFileId
            {
                get { return m_LocalFileId; }
                set { m_LocalFileId = value; }
            }
        }

        /// <summary>
        /// File reference whose Address is stored as an attribute.
        /// </summary>
        [XmlRoot(ElementName = CELEMENT_FILE)]
        public class clsDataItemFile : clsDataItemBase
        {

            #region "Constructors"

            public clsDataItemFile()
            {
            }

            public clsDataItemFile(string name)
                : base(name, null)
            {
            }
            #endregion

            #region "Member Variabeln"
            private string m_Address = "";
            #endregion


            [XmlAttribute]
            public string Address
            {
                get { return this.m_Address; }
                set { this.m_Address = value; }
            }
        }

        /// <summary>
        /// Install instructions with one FILE child plus flags and command data stored as
        /// attributes.
        /// </summary>
        [XmlRoot(ElementName = CELEMENT_INSTALL)]
        public class clsDataItemInstall : clsDataItemBase
        {
            private static Dictionary<string, clsSupportedType> m_SupportedTypeList;

            private clsDataItemFile m_File;

            static clsDataItemInstall()
            {
                m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
                m_SupportedTypeList.Add("FILE", new clsSupportedType(typeof(clsDataItemFile), true, true));
            }

            #region "Constructors"

            public clsDataItemInstall()
                : base(m_SupportedTypeList)
            {
            }

            public clsDataItemInstall(string id)
                : base(id, m_SupportedTypeList)
            {
            }
            #endregion
            /// <summary>
            /// Lazily resolves the FILE child, caching it under LockObject. When none exists,
            /// GetItem adds a new empty clsDataItemFile to the list.
            /// </summary>
            public clsDataItemFile File
            {
                get
                {
                    lock (LockObject)
                    {
                        if (this.m_File == null)
                        {
                            this.m_File = this.GetItem<clsDataItemFile>();
                        }
                    }
                    return this.m_File;
                }
            }

            private enumYesNo m_RequiresAdminRights = enumYesNo.No;
            [XmlAttribute]
            public enumYesNo RequiresAdminRights
            {
                get { return this.m_RequiresAdminRights; }
                set { this.m_RequiresAdminRights = value; }
            }

            private enumYesNo m_RequiresQuaneVelClose = enumYesNo.No;
            [XmlAttribute]
            public enumYesNo RequiresQuaneVelClose
            {
                get { return this.m_RequiresQuaneVelClose; }
                set { this.m_RequiresQuaneVelClose = value; }
            }

            private string m_Stub = "";
            [XmlAttribute]
            public string Stub
            {
                get { return this.m_Stub; }
                set { this.m_Stub = value; }
            }

            private string m_CmdLine = "";
            [XmlAttribute]
            public string CmdLine
            {
                get { return this.m_CmdLine; }
                set { this.m_CmdLine = value; }
            }

            private enumInstallFileType m_InstallFileType;
            /// <summary>
            /// In XML this attribute is named "FileType", not after the property.
            /// </summary>
            [XmlAttribute(AttributeName = "FileType")]
            public enumInstallFileType InstallFileType
            {
                get { return this.m_InstallFileType; }
                set { this.m_InstallFileType = value; }
            }
        }
    }
}
