/*
 * Base class for every update-manager data item: an XML-serializable object that also owns a
 * dictionary of child items. The child types an instance may hold come from a supported-type table
 * passed to its constructor, keyed by XML element name. LoadData walks XML element by element,
 * deserializing each supported child with XmlSerializer and recursing into it. SaveData serializes
 * the held items in table order and then recurses into the elements it just wrote. Static helpers
 * read typed attribute values with fallbacks and write attributes only when they carry a value,
 * and dates use fixed invariant formats.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.XPath;
using JALREFEN.Enumerations;
using PWUtil5;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data
{
	namespace DataItem
	{
        public abstract class clsDataItemBase : clsDataFileConsts
        {
            #region "static Methods"
            /// <summary>
            /// Tried in order, and each format must match the whole text. A value with seconds
            /// matches only the first format, and a bare time matches only the last.
            /// </summary>
            private static List<string> m_DateFormatList;
            [XmlIgnore()]
            protected readonly object LockObject = new object();
            static clsDataItemBase()
            {
                m_DateFormatList = new List<string>();
                m_DateFormatList.Add("yyyy-MM-dd HH:mm:ss");
                m_DateFormatList.Add("yyyy-MM-dd HH:mm");
                m_DateFormatList.Add("yyyy-MM-dd");
                m_DateFormatList.Add("HH:mm:ss");
            }
            /// <summary>
            /// Looks up name in typelist and builds an instance of that type. An entry with an
            /// empty key acts as a fallback when no key equals name. A null typelist, or no match
            /// and no fallback, returns null.
            /// </summary>
            public static clsDataItemBase FactoryGetDataItem(Dictionary<string, clsSupportedType> typelist, string name)
            {
                clsDataItemBase result = null;
                if (typelist != null)
                {
                    Type itemtype = null;
                    foreach (KeyValuePair<string, clsSupportedType> kvi in typelist)
                    {
                        if (kvi.Key == name)
                        {
                            itemtype = kvi.Value.Type;
                            break;
                        }

                        else if (kvi.Key == "")
                        {
                            itemtype = kvi.Value.Type;
                        }
                    }
                    if (itemtype != null)
                    {
                        // Now create the object itself
                        // The chosen type needs a public constructor taking a single string, or
                        // CreateInstance throws.
                        result = (clsDataItemBase)Activator.CreateInstance(itemtype, new object[] { name });
                    }
                }
                return result;
            }

            public static string GetAttributeValue(XmlElement element, string name, string defvalue)
            {
                return clsXml.GetAttributeValue(element, name, defvalue);
            }

            public static int GetAttributeValue(XmlElement element, string name, int defvalue)
            {
                return clsXml.GetAttributeValue(element, name, defvalue);
            }

            /// <summary>
            /// Parses with the invariant culture and NumberStyles.Any, so "1,000" gives 1000.
            /// Negative or malformed text, or a missing attribute, returns defvalue.
            /// </summary>
            public static uint GetAttributeValue(XmlElement element, string name, uint defvalue)
            {
                uint result = defvalue;
                string rawvalue = clsXml.GetAttributeValue(element, name, "");
                if (rawvalue != "")
                {
                    if (!uint.TryParse(rawvalue, NumberStyles.Any, CultureInfo.InvariantCulture, out result))
                    {
                        result = defvalue;
                    }
                }
                return result;
            }

            public static long GetAttributeValue(XmlElement element, string name, long defvalue)
            {
                long result = defvalue;
                string rawvalue = clsXml.GetAttributeValue(element, name, "");
                if (rawvalue != "")
                {
                    if (!long.TryParse(rawvalue, NumberStyles.Any, CultureInfo.InvariantCulture, out result))
                    {
                        result = defvalue;
                    }
                }
                return result;
            }

            public static float GetAttributeValue(XmlElement element, string name, float defvalue)
            {
                float result = defvalue;
                string rawvalue = clsXml.GetAttributeValue(element, name, "");
                if (rawvalue != "")
                {
                    if (!float.TryParse(rawvalue, NumberStyles.Any, CultureInfo.InvariantCulture, out result))
                    {
                        result = defvalue;
                    }
                }
                return result;
            }

            /// <summary>
            /// Names are matched case-insensitively. Enum.TryParse also accepts numeric text,
            /// including numbers with no defined member.
            /// </summary>
            public static TEnum GetAttributeValue<TEnum>(XmlElement element, string name, TEnum defvalue) where TEnum : struct
            {
                TEnum result = defvalue;
                string rawvalue = clsXml.GetAttributeValue(element, name, "");
                if (rawvalue != "")
                {
                    if (!Enum.TryParse<TEnum>(rawvalue, true, out result))
                    {
                        result = defvalue;
                    }
                }
                return result;
            }

            public static DateTime? GetAttributeValue(XmlElement element, string name, DateTime? defvalue)
            {
                return ParseDate(clsXml.GetAttributeValue(element, name, ""), defvalue);
            }
            /// <summary>
            /// A null or unmatched text returns defvalue. A text matching only "HH:mm:ss" gets the
            /// current date, and every parsed value gets DateTimeKind.Local.
            /// </summary>
            public static DateTime? ParseDate(string text, DateTime? defvalue = null)
            {
                DateTime? result = defvalue;
                if (text != "")
                {
                    DateTime resultdate;
                    foreach (string formatiter in m_DateFormatList)
                    {
                        if (DateTime.TryParseExact(text, formatiter, CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out resultdate))
                        {
                            result = resultdate;
                            break;
                        }
                    }
                }
                return result;
            }
            public static void WriteAttributeValue(XmlTextWriter wrt, string name, DateTime? value)
            {
                if (value != null)
                {
                    // The invariant culture is passed, so the time separator is ':', which is what
                    // ParseDate reads.
                    wrt.WriteAttributeString(name, value.Value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                }
            }

            public static void WriteAttributeValue(XmlTextWriter wrt, string name, string value)
            {
                if (!string.IsNullOrEmpty(value))
                {
                    wrt.WriteAttributeString(name, value);
                }
            }

            /// <summary>
            /// Zero is not written, so reading the attribute back yields whatever default the
            /// reader passes.
            /// </summary>
            public static void WriteAttributeValue(XmlTextWriter wrt, string name, int value)
            {
                if (value != 0)
                {
                    wrt.WriteAttributeString(name, value.ToString());
                }
            }

            /// <summary>
            /// As with int, zero is omitted. Non-zero values use invariant formatting so the float
            /// overload of GetAttributeValue can parse them.
            /// </summary>
            public static void WriteAttributeValue(XmlTextWriter wrt, string name, float value)
            {
                if (value != 0)
                {
                    wrt.WriteAttributeString(name, value.ToString(CultureInfo.InvariantCulture));
                }
            }

            #endregion
            #region "Member Variabeln"

            private string m_Id;

            private DateTime? m_LastUpdate = null;

            /// <summary>
            /// Child items keyed by Hashkey when loaded, or by a caller-chosen name when set. It is
            /// null for instances built with the parameterless constructor.
            /// </summary>
            private Dictionary<string, clsDataItemBase> m_ItemList;

            /// <summary>
            /// Element name to child type. It decides which children LoadData accepts, which types
            /// SetItem allows, and the order SaveData writes them in.
            /// </summary>
            private Dictionary<string, clsSupportedType> m_SupportedTypeList;

            #endregion

            #region "Constructors"

            /// <summary>
            /// Leaves both the item list and the supported-type table null. LoadData and SaveData
            /// then do nothing, while the item methods need one of the other constructors.
            /// </summary>
            protected clsDataItemBase()
            {
            }

            protected clsDataItemBase(Dictionary<string, clsSupportedType> supportedtypelist)
            {
                this.m_SupportedTypeList = supportedtypelist;
                this.m_ItemList = new Dictionary<string, clsDataItemBase>();
            }

            protected clsDataItemBase(string id, Dictionary<string, clsSupportedType> supportedtypelist)
            {
                this.m_Id = id;
                this.m_SupportedTypeList = supportedtypelist;
                this.m_ItemList = new Dictionary<string, clsDataItemBase>();
            }

            #endregion

            /// <summary>
            /// Requires an exact type match with a table entry, so a subclass of a listed type is
            /// rejected. A null table makes the loop throw.
            /// </summary>
            private void CheckValidType(Type t)
            {
                bool valid = false;
                foreach (KeyValuePair<string, clsSupportedType> kvpitem in this.m_SupportedTypeList)
                {
                    if (kvpitem.Value.Type == t)
                    {
                        valid = true;
                        break;
                    }
                }

                if (!valid)
                {
                    throw new Exception("Type " + t.ToString() + " not supported by class " + this.GetType().ToString());
                }
            }

            /// <summary>
            /// Accepts only elements whose name is a table key. The matching child is deserialized
            /// into the listed type, and its own children are loaded recursively into its list.
            /// </summary>
            internal void LoadData(XmlNode element)
            {
                if (this.m_SupportedTypeList != null && this.m_SupportedTypeList.Count > 0 && this.m_SupportedTypeList.ContainsKey(element.Name))
                {
                    using (StringReader strreader = new StringReader(element.OuterXml))
                    {
                        Type itemtype = this.m_SupportedTypeList[element.Name].Type;
                        XmlSerializer serializer = new XmlSerializer(itemtype);
                        clsDataItemBase dataitem = serializer.Deserialize(strreader) as clsDataItemBase;
                        if (dataitem != null)
                        {
                            foreach (XmlNode childnode in element.ChildNodes)
                            {
                                dataitem.LoadData(childnode);
                            }

                            // Stored under Hashkey, which is Id or else the type name. Two
                            // siblings of the same type with no Id share a key, so the later one
                            // replaces the earlier.
                            this.m_ItemList[dataitem.Hashkey] = dataitem;
                        }
                    }
                }
            }

            protected virtual void ResetData()
            {
                this.m_ItemList.Clear();
            }

            /// <summary>
            /// When name is null, every entry whose value is a T is removed. With a name, only an
            /// entry under that key whose value is a T is removed.
            /// </summary>
            public void DeleteItem<T>(string name = null) where T : clsDataItemBase
            {
                lock (LockObject)
                {
                    List<string> itemlist = new List<string>();
                    foreach (KeyValuePair<string, clsDataItemBase> kvpitem in this.m_ItemList)
                    {
                        if (kvpitem.Value is T)
                        {
                            if (name == null || name == kvpitem.Key)
                            {
                                itemlist.Add(kvpitem.Key);
                            }
                        }
                    }

                    foreach (string removeitem in itemlist)
                    {
                        this.m_ItemList.Remove(removeitem);
                    }
                }
            }

            /// <summary>
            /// Replaces only the entry under name, which defaults to the item's runtime type name.
            /// Other items of the same type are kept.
            /// </summary>
            public void SetItem(clsDataItemBase item, string name = null)
            {
                this.CheckValidType(item.GetType());
                lock (LockObject)
                {
                    if (name == null)
                    {
                        name = item.GetType().Name;
                    }
                    this.m_ItemList[name] = item;
                }
            }

            /// <summary>
            /// Removes every existing entry whose value is a T, including subclasses, before
            /// storing item under name. The result is one T per list. The default name is
            /// typeof(T).Name, which can differ from the item's runtime type.
            /// </summary>
            public void SetItem<T>(T item, string name = null) where T : clsDataItemBase
            {
                this.CheckValidType(typeof(T));
                lock (LockObject)
                {
                    if (name == null)
                    {
                        name = typeof(T).Name;
                    }
                    List<string> itemlist = new List<string>();
                    foreach (KeyValuePair<string, clsDataItemBase> kvpitem in this.m_ItemList)
                    {
                        if (kvpitem.Value is T)
                        {
                            itemlist.Add(kvpitem.Key);
                        }
                    }
                    foreach (string removeitem in itemlist)
                    {
                        this.m_ItemList.Remove(removeitem);
                    }
                    this.m_ItemList[name] = item;
                }
            }

            /// <summary>
            /// Returns a new list, so callers can change it without affecting the dictionary. The
            /// order follows dictionary enumeration.
            /// </summary>
            public IList<T> GetItems<T>() where T : clsDataItemBase
            {
                List<T> items = new List<T>();
                lock (LockObject)
                {
                    foreach (KeyValuePair<string, clsDataItemBase> kvpitem in this.m_ItemList)
                    {
                        T titem = kvpitem.Value as T;
                        if (titem != null)
                        {
                            items.Add(titem);
                        }
                    }
                }
                return items;
            }

            /// <summary>
            /// Returns the first T found. If there is none, it creates one with T's parameterless
            /// constructor and adds it under typeof(T).Name. Add throws if that key already holds
            /// an item of another type.
            /// </summary>
            public T GetItem<T>() where T : clsDataItemBase
            {
                T result = null;
                lock (LockObject)
                {
                    foreach (KeyValuePair<string, clsDataItemBase> kvpitem in this.m_ItemList)
                    {
                        T titem = kvpitem.Value as T;
                        if (titem != null)
                        {
                            result = titem;
                            break;
                        }
                    }

                    if (result == null)
                    {
                        result = (T)Activator.CreateInstance(typeof(T));
                        this.m_ItemList.Add(typeof(T).Name, result);
                    }
                }
                return result;
            }

            /// <summary>
            /// An entry under name that is not a T is discarded and replaced. The new T gets name
            /// as its Id, so its Hashkey matches the key it is stored under.
            /// </summary>
            public T GetItem<T>(string name) where T : clsDataItemBase
            {
                T result = null;
                lock (LockObject)
                {
                    if (this.m_ItemList.ContainsKey(name))
                    {
                        result = this.m_ItemList[name] as T;
                        if (result == null)
                        {
                            this.m_ItemList.Remove(name);
                        }
                    }

                    if (result == null)
                    {
                        result = (T)Activator.CreateInstance(typeof(T));
                        result.Id = name;
                        this.m_ItemList.Add(name, result);
                    }
                }
                return result;
            }

            /// <summary>
            /// Writes held items of each table type, in table order, as children of element, then
            /// fills each written child from its own item. Items whose exact type is not in the
            /// table are not written.
            /// </summary>
            internal virtual void SaveData(XmlNode element)
            {
                if (this.m_SupportedTypeList != null)
                {
                    List<clsDataItemBase> itemlist = new List<clsDataItemBase>();

                    XmlSerializerNamespaces emptyNamespaces = new XmlSerializerNamespaces(new XmlQualifiedName[] { XmlQualifiedName.Empty });
                    using (XmlWriter writer = element.CreateNavigator().AppendChild())
                    {
                        writer.WriteWhitespace("");
                        foreach (KeyValuePair<string, clsSupportedType> kvptype in this.m_SupportedTypeList)
                        {
                            foreach (KeyValuePair<string, clsDataItemBase> kvpitem in this.m_ItemList)
                            {
                                if (kvpitem.Value.GetType() == kvptype.Value.Type)
                                {
                                    XmlSerializer serializer = new XmlSerializer(kvptype.Value.Type);
                                    serializer.Serialize(writer, kvpitem.Value, emptyNamespaces);
                                    itemlist.Add(kvpitem.Value);
                                }
                            }
                        }
                        writer.Close();
                    }

                    // Pairs the i-th saved item with the i-th child element. This holds only while
                    // element had no child nodes before this call, as is the case for a root that
                    // has only attributes.
                    for (int i = 0; i < itemlist.Count; i++)
                    {
                        itemlist[i].SaveData(element.ChildNodes[i]);
                    }
                }
            }

            /// <summary>
            /// Key under which LoadData stores this item in its parent's list: Id when set,
            /// otherwise the class name.
            /// </summary>
            [XmlIgnore()]
            public virtual string Hashkey
            {
                get
                {
                    if (!string.IsNullOrEmpty(this.m_Id))
                    {
                        return m_Id;
                    }
                    return this.GetType().Name;
                }
            }
            [XmlAttribute()]
            public string Id
            {
                get { return this.m_Id; }
                set { this.m_Id = value; }
            }
            [XmlIgnore()]
            public Dictionary<string, clsDataItemBase> ItemList
            {
                // Returns the live dictionary rather than a copy, and does not take LockObject.
                get { return this.m_ItemList; }
            }
            [XmlIgnore()]
            public DateTime? LastUpdate
            {
                get { return this.m_LastUpdate; }
                set { this.m_LastUpdate = value; }
            }
            /// <summary>
            /// Carries LastUpdate through XmlSerializer. A null date gives a null string, so no
            /// attribute is written, and text that ParseDate cannot read sets LastUpdate to null.
            /// </summary>
            [XmlAttribute(AttributeName = "LastUpdate")]
            public string LastUpdateString
            {
                get
                {
                    string result = null;
                    if (this.m_LastUpdate != null)
                    {
                        result = this.m_LastUpdate.Value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                    }
                    return result;
                }
                set { this.m_LastUpdate = clsDataItemBase.ParseDate(value, null); }
            }
        }
	}
}
