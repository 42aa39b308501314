/*
 * Base of every update-manager data node. A node has an Id, a dictionary of child nodes keyed by
 * name, and a table mapping the XML element names it may contain to node types. LoadData reads the
 * Id attribute, builds a child for each element named in the table through FactoryGetDataItem,
 * loads that child recursively, and then lets the subclass read its own attributes in DoLoadData;
 * SaveData mirrors this through WriteAttributes followed by one element per child. The Get, Set
 * and Delete item methods change the children under LockObject, and the static attribute helpers
 * parse with a fallback to a default and write only non-empty values.
 */
using System;
using System.Xml;
using System.Collections.Generic;
using System.Linq;
using System.Globalization;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public abstract class clsDataItemBase
    {
        #region Fields

        /// <summary>
        /// Formats accepted when reading date attributes, tried in list order; the writer always
        /// uses the first one.
        /// </summary>
        private static List<string> m_DateFormatList;
        private Dictionary<string, clsSupportedType> m_SupportedTypeList;
        private string m_Id = "";
        /// <summary>
        /// The Id given at construction: LoadData falls back to it when there is no Id attribute,
        /// and WriteAttributes writes Id only when the current Id differs from it.
        /// </summary>
        private string m_InitialId = "";
        /// <summary>
        /// Stays null for nodes built with the single-argument constructor, which sets no type
        /// table.
        /// </summary>
        private Dictionary<string, clsDataItemBase> m_ItemList;

        public readonly clsPWUpdateManager UpdateManager;
        /// <summary>
        /// Guards m_ItemList, and subclasses also use it for their lazily cached children.
        /// </summary>
        protected readonly object LockObject = new object();

        #endregion

        #region Factory-Method

        /// <summary>
        /// An exact key match wins at once, and a "" key serves as the fallback: with the table
        /// {"": A, "FILE": B}, the name "TEXT" gives A. Returns null if the table is null or
        /// nothing matches, and the type found needs a constructor taking (update manager, name).
        /// </summary>
        public static clsDataItemBase FactoryGetDataItem(clsPWUpdateManager updatemanager,
            Dictionary<string, clsSupportedType> typelist, string name)
        {
            clsDataItemBase item = null;
            if (typelist != null)
            {
                Type t = null;
                foreach (KeyValuePair<string, clsSupportedType> pair in typelist)
                {
                    if (pair.Key == name)
                    {
                        t = pair.Value.Type;
                        break;
                    }
                    else if (pair.Key == "")
                    {
                        t = pair.Value.Type;
                    }
                }

                if (t != null)
                {
                    item = (clsDataItemBase)Activator.CreateInstance(t, updatemanager, name);
                }
            }
            return item;
        }

        #endregion

        #region Ctor

        static clsDataItemBase()
        {
            m_DateFormatList = new List<string>();
            m_DateFormatList.Add("yyyy-MM-dd HH:mm:ss");
            m_DateFormatList.Add("yyyy-MM-dd HH:mm");
            m_DateFormatList.Add("yyyy-MM-dd");
            m_DateFormatList.Add("HH:mm:ss");
        }

        /// <summary>
        /// The Id becomes the runtime type name, and no type table or item list is created.
        /// </summary>
        protected clsDataItemBase(clsPWUpdateManager updatemanager)
        {
            m_Id = GetType().ToString();
            m_InitialId = m_Id;
            this.UpdateManager = updatemanager;
        }

        protected clsDataItemBase(clsPWUpdateManager updatemanager, string name,
            Dictionary<string, clsSupportedType> supportedtypelist)
        {
            m_Id = name;
            m_InitialId = m_Id;
            m_SupportedTypeList = supportedtypelist;
            m_ItemList = new Dictionary<string, clsDataItemBase>();
            this.UpdateManager = updatemanager;
        }

        #endregion

        #region Manage Items

        /// <summary>
        /// Compares exact types against the table values, so a subclass of a registered type is
        /// rejected with an exception.
        /// </summary>
        private void CheckValidType(Type t)
        {
            bool found = false;
            foreach (KeyValuePair<string, clsSupportedType> st in m_SupportedTypeList)
            {
                if (st.Value.Type == t)
                {
                    found = true;
                    break;
                }
            }
            if (!found)
            {
                throw new Exception("Type " + t.ToString() + " not supported by class " +
                    (this.GetType()).ToString());
            }
        }

        #endregion

        #region Loading-/Saving-Functions

        #region Attribute-Parsing

        public static string GetAttributeValue(XmlElement element, string name, string defvalue)
        {
            return PWUtil5.clsXml.GetAttributeValue(element, name, defvalue);
        }

        public static int GetAttributeValue(XmlElement element, string name, int defvalue)
        {
            return PWUtil5.clsXml.GetAttributeValue(element, name, defvalue);
        }

        /// <summary>
        /// A missing or empty attribute gives the default; with NumberStyles.Any and the invariant
        /// culture, "1,000" parses to 1000, while "-1" fails for uint and also gives the default.
        /// </summary>
        public static uint GetAttributeValue(XmlElement element, string name, uint defvalue)
        {
            uint result = defvalue;
            string value = PWUtil5.clsXml.GetAttributeValue(element, name, "");
            if (value != "")
            {
                if (!UInt32.TryParse(value, NumberStyles.Any,
                    CultureInfo.InvariantCulture, out result))
                {
                    result = defvalue;
                }
            }
            return result;
        }

        public static long GetAttributeValue(XmlElement element, string name, long defvalue)
        {
            long result = defvalue;
            string value = PWUtil5.clsXml.GetAttributeValue(element, name, "");
            if (value != "")
            {
                if (!Int64.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, out result))
                {
                    result = defvalue;
                }
            }
            return result;
        }

        /// <summary>
        /// The invariant culture makes "1.5" parse as one and a half whatever the machine's culture
        /// is.
        /// </summary>
        public static float GetAttributeValue(XmlElement element, string name, float defvalue)
        {
            float result = defvalue;
            string value = PWUtil5.clsXml.GetAttributeValue(element, name, "");
            if (value != "")
            {
                if (!float.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, out result))
                {
                    result = defvalue;
                }
            }
            return result;
        }

        /// <summary>
        /// The match on member names ignores case, and Enum.TryParse also accepts numeric strings,
        /// even ones that are not defined members.
        /// </summary>
        public static TEnum GetAttributeValue<TEnum>(XmlElement element, string name, TEnum defvalue)
            where TEnum : struct
        {
            TEnum result = defvalue;
            string value = PWUtil5.clsXml.GetAttributeValue(element, name, "");
            if (value != "")
            {
                if (!Enum.TryParse<TEnum>(value, true, out result))
                {
                    result = defvalue;
                }
            }
            return result;
        }

        /// <summary>
        /// Formats are tried in order until one matches the whole string; a time-only value matches
        /// the last format and, per DateTime.TryParseExact, takes the current date. If nothing
        /// matches, the default is returned.
        /// </summary>
        public static DateTime? GetAttributeValue(XmlElement element, string name,
            DateTime? defvalue)
        {
            DateTime? result = defvalue;
            string value = PWUtil5.clsXml.GetAttributeValue(element, name, "");
            if (value != "")
            {
                DateTime parsedvalue;
                foreach (string format in m_DateFormatList)
                {
                    if (DateTime.TryParseExact(value, format,
                        CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out parsedvalue))
                    {
                        result = parsedvalue;
                        break;
                    }
                }
            }
            return result;
        }

        #endregion

        #region Save Attriutes

        public static void WriteAttributeValue(XmlTextWriter wrt, string name, DateTime? value)
        {
            if (value.HasValue)
            {
                // Written in the first accepted format, so the reader above parses it back; a null
                // value writes nothing.
                wrt.WriteAttributeString(name, value.Value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
            }
        }

        public static void WriteAttributeValue(XmlTextWriter wrt, string name, string value)
        {
            if (!String.IsNullOrEmpty(value))
            {
                wrt.WriteAttributeString(name, value);
            }
        }

        public static void WriteAttributeValue(XmlTextWriter wrt, string name, int value)
        {
            // Zero is never written, so a zero value reads back as the caller's default, which
            // keeps it zero only when that default is zero.
            if (value != 0)
            {
                wrt.WriteAttributeString(name, value.ToString());
            }
        }

        public static void WriteAttributeValue(XmlTextWriter wrt, string name, float value)
        {
            // As with int, zero is not written; non-zero values use the invariant culture, so the
            // float reader parses them back.
            if (value != 0)
            {
                wrt.WriteAttributeString(name, value.ToString(CultureInfo.InvariantCulture));
            }
        }

        #endregion

        #region Inner functions

        /// <summary>
        /// This function ist called when the data of the dataobject should be loaded
        /// This function is only called from the method LoadData
        /// </summary>
        /// <param name="element"></param>
        protected virtual void DoLoadData(XmlElement element)
        {
        }

        public void LoadData(XmlElement element, bool localfile = false)
        {
            // Clears earlier children so that loading again does not add to them.
            ResetData();

            // The Id attribute overrides the construction Id; without it the node keeps the name
            // it was created with, which for a child is its element name.
            m_Id = GetAttributeValue(element, "Id", m_InitialId);

            if ((m_SupportedTypeList != null) && (m_SupportedTypeList.Count > 0))
            {
                foreach (XmlNode node in element.ChildNodes)
                {
                    string nodetype = node.LocalName;
                    // Elements not named in the table are ignored, and the XmlElement check below
                    // skips text and comment nodes.
                    if (m_SupportedTypeList.ContainsKey(nodetype))
                    {
                        XmlElement subelement = node as XmlElement;
                        if (subelement != null)
                        {
                            clsDataItemBase item = FactoryGetDataItem(UpdateManager,
                                m_SupportedTypeList, nodetype);
                            if (item != null)
                            {
                                // The check uses the element-name Id before loading, and the child
                                // is then stored under the Id it loaded: two SERVER elements with
                                // Ids a and b end up under the keys a and b.
                                if (!m_ItemList.ContainsKey(item.Id))
                                {
                                    item.LoadData(subelement);
                                    m_ItemList.Add(item.Id, item);
                                }
                            }
                        }
                    }
                }
            }
            // Runs after the children are loaded, so subclass attribute parsing can rely on them.
            DoLoadData(element);
        }

        protected virtual void ResetData()
        {
            // Nodes without a type table have no list to clear.
            if (m_ItemList != null)
            {
                m_ItemList.Clear();
            }
        }

        #endregion

        #endregion

        #region Manage (sub) items

        /// <summary>
        /// A null name removes every child assignable to T; otherwise only the child under that
        /// key, and only if it is a T.
        /// </summary>
        public void DeleteItem<T>(string name = null)
            where T : clsDataItemBase
        {
            lock (LockObject)
            {
                // Keys are collected first because removing entries while enumerating a Dictionary
                // throws.
                List<string> keys = new List<string>();
                foreach (KeyValuePair<string, clsDataItemBase> pair in m_ItemList)
                {
                    if (pair.Value is T)
                    {
                        if ((name == null) || (name == pair.Key))
                        {
                            keys.Add(pair.Key);
                        }
                    }
                }
                foreach (string key in keys)
                {
                    m_ItemList.Remove(key);
                }
            }
        }

        /// <summary>
        /// Checks the runtime type and keys the item by its type name by default; only the entry
        /// under that key is replaced, so other items of the same type stay.
        /// </summary>
        public void SetItem(clsDataItemBase item, string name = null)
        {
            CheckValidType(item.GetType());
            lock (LockObject)
            {
                if (name == null)
                {
                    name = item.GetType().ToString();
                }
                m_ItemList[name] = item;
            }
        }

        /// <summary>
        /// Unlike the non-generic overload, this checks typeof(T) and first removes every existing
        /// child assignable to T, so afterwards the new item is the only T left.
        /// </summary>
        public void SetItem<T>(T item, string name = null)
            where T : clsDataItemBase
        {
            CheckValidType(typeof(T));
            lock (LockObject)
            {
                if (name == null)
                {
                    name = typeof(T).ToString();
                }
                List<string> keys = new List<string>();
                foreach (KeyValuePair<string, clsDataItemBase> pair in m_ItemList)
                {
                    if (pair.Value is T)
                    {
                        keys.Add(pair.Key);
                    }
                }
                foreach (string key in keys)
                {
                    m_ItemList.Remove(key);
                }
                m_ItemList[name] = item;
            }
        }

        /// <summary>
        /// Returns a new list built under the lock, so callers may change the node while they
        /// iterate over the result.
        /// </summary>
        public IList<T> GetItems<T>()
            where T : clsDataItemBase
        {
            List<T> list = new List<T>();
            lock (LockObject)
            {
                foreach (KeyValuePair<string, clsDataItemBase> pair in m_ItemList)
                {
                    T t = pair.Value as T;
                    if (t != null)
                    {
                        list.Add(t);
                    }
                }
            }
            return list;
        }

        /// <summary>
        /// Returns the first child assignable to T; if there is none, it creates one keyed by the
        /// type name and stores it, so a plain read can add a node that is saved later.
        /// </summary>
        public T GetItem<T>() where T : clsDataItemBase
        {
            T t = default(T);
            lock (LockObject)
            {
                foreach (KeyValuePair<string, clsDataItemBase> pair in m_ItemList)
                {
                    t = pair.Value as T;
                    if (t != null)
                    {
                        break;
                    }
                }

                if (t == null)
                {
                    t = (T)Activator.CreateInstance(typeof(T), UpdateManager, typeof(T).ToString());
                    m_ItemList.Add(typeof(T).ToString(), t);
                }
            }
            return t;
        }

        /// <summary>
        /// If the key holds a node of another type, that node is dropped and replaced by a new T
        /// with Id set to name; because its construction Id is the type name, WriteAttributes will
        /// write the Id attribute for it.
        /// </summary>
        public T GetItem<T>(string name) where T : clsDataItemBase
        {
            T t = default(T);
            lock (LockObject)
            {
                if (m_ItemList.ContainsKey(name))
                {
                    t = m_ItemList[name] as T;
                    if (t == null)
                    {
                        m_ItemList.Remove(name);
                    }
                }
                if (t == null)
                {
                    t = (T)Activator.CreateInstance(typeof(T), UpdateManager, typeof(T).ToString());
                    t.Id = name;
                    m_ItemList.Add(name, t);
                }
            }
            return t;
        }

        #endregion

        #region Save-Functions

        protected virtual void WriteAttributes(XmlTextWriter wrt)
        {
            // For a SERVER element loaded with Id a, the construction Id "SERVER" differs from a,
            // so Id="a" is written; an Id that never changed is left out.
            if (m_InitialId != m_Id)
            {
                WriteAttributeValue(wrt, "Id", m_Id);
            }
        }

        /// <summary>
        /// Attributes are written first, as XmlWriter requires; then children are grouped by table
        /// entry in table order, and only children whose type exactly equals an entry's type are
        /// written, under that entry's element name.
        /// </summary>
        protected virtual void SaveData(XmlTextWriter wrt)
        {
            WriteAttributes(wrt);
            if (m_SupportedTypeList != null)
            {
                foreach (KeyValuePair<string, clsSupportedType> typelistpair in m_SupportedTypeList)
                {
                    foreach (KeyValuePair<string, clsDataItemBase> itempair in m_ItemList)
                    {
                        if (itempair.Value.GetType() == typelistpair.Value.Type)
                        {
                            wrt.WriteStartElement(typelistpair.Key);
                            itempair.Value.SaveData(wrt);
                            wrt.WriteEndElement();
                        }
                    }
                }
            }
        }

        #endregion

        #region Properties

        public string Id
        {
            get { return m_Id; }
            set { m_Id = value; }
        }

        /// <summary>
        /// Returns the live dictionary without taking the lock; FactoryLoadSubStructureFromServer
        /// enumerates it directly.
        /// </summary>
        public Dictionary<string, clsDataItemBase> ItemList
        {
            get { return m_ItemList; }
        }

        #endregion

    }
}
