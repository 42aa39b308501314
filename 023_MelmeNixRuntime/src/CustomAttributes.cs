using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.DtmRuntime.Data;
using System.Globalization;

namespace MelmeNix.Runtime
{
	/// <summary>
	/// 	Represents the management of custom project attributes.
	/// </summary>
	internal class CustomAttributes : BaseAspectsCore, IDisposable, IEnumerable, ICustomAttributes
	{
		#region Private Members

		/// <summary>
		/// Keyed by name and sorted by name, so index positions follow the sort order of the names.
		/// </summary>
		private readonly SortedList<string, CustomAttribute> items;
		private readonly CustomAttributeEvents customEvents;
		/// <summary>
		/// Set when another writer reports a change to the custom attributes. Every read or write
		/// first reloads the data when it is set.
		/// </summary>
		private bool dirty = false;
        private DatabaseInteractor adapter;

        #endregion

        #region Constructor

        /// <summary>
        /// 	Initializes an instance of CustomAttributes.
        /// </summary>
        /// <param name="dbAdapter">
        /// 	The database adapter.
        /// </param>
        protected internal CustomAttributes(DatabaseInteractor dbAdapter)
            : base(dbAdapter.Helper)
		{
			this.items = new SortedList<string, CustomAttribute>();
			this.customEvents = new CustomAttributeEvents();
            this.adapter = dbAdapter;
            // Loading must happen before the handler is attached, so that the first load does not
            // race with change notifications.
            this.LoadData();
            dbAdapter.RecordChanged += NotificationOfChanges;
        }

		#endregion
        #region Events

        /// <summary>
        /// 	Represents all of the change events available for this custom attribute.
        /// </summary>
        public virtual ICustomAttributeEvents Events
		{
			get
			{
				return this.customEvents;
			}
		}

		#endregion

        #region Methods and Properties

        /// <summary>
        /// 	Gets or sets a custom element based on the specified name.
        /// </summary>
        /// <param name="name">
        /// 	The name of the custom attribute.
        /// </param>
        /// <returns>
        /// 	The custom attribute, or the result of setting it.
        /// </returns>
        /// <exception cref="System.ArgumentOutOfRangeException">
        /// 	The attribute name passed in is not supported.
        /// </exception>
        /// <exception cref="InvalidDataAccessModeException">
        /// 	The Runtime Frame is in the wrong data access mode.
        /// </exception>
        public virtual string this[string name]
		{
			get
			{
				// Reloading replaces the persisted entries only. Entries that are not persisted
				// survive the reload.
				if (this.dirty)
				{
					this.LoadData();
				}
				if (!this.items.ContainsKey(name))
				{
                    throw new ArgumentOutOfRangeException("name", FrameProjectResources.CustomAttributes003);	// The attribute with the specified name does not exist.
				}
				CustomAttribute retVal = (CustomAttribute)this.items[name];
				return retVal.Value;
			}

            set
            {
                if (this.dirty)
                {
                    this.LoadData();
                }
                if (!this.items.ContainsKey(name))
                {
                    throw new ArgumentOutOfRangeException("name", FrameProjectResources.CustomAttributes003);	// The attribute with the specified name does not exist.
                }
                CustomAttribute ca = (CustomAttribute)this.items[name];
                // The read-only check applies only to persisted attributes. Entries kept in memory
                // only can still be changed in read-only mode.
                if (ca.IsPersisted && this.adapter.Helper.AccessMode == DataAccessModeEnum.ReadOnly)
                {
                    throw new InvalidDataAccessModeException(this, FrameProjectResources.CustomAttributes005);	// In the wrong data access mode for this operation.
                }
                // The in-memory value changes before the database write. If the write throws, the
                // new value stays in memory and no event is raised.
                ca.Value = value;
                if (ca.IsPersisted)
                {
                    // The whole persisted set is written again, not just this attribute.
                    this.WriteValueToDatabase(name);
                }
                this.customEvents.OnAttributeChanged(this, name);
            }
		}

		/// <summary>
		/// 	Gets a custom attribute by its relative position in the list.
		/// </summary>
		/// <param name="index">
		/// 	The index of the custom attribute.
		/// </param>
		/// <returns>
		/// 	The custom attribute.
		/// </returns>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// 	The attribute index passed in is not supported.
		/// </exception>
		/// <exception cref="InvalidDataAccessModeException">
		/// 	The Runtime Frame is in the wrong data access mode.
		/// </exception>
		public virtual string this[int index]
		{
			get
			{
				if (this.dirty)
				{
					this.LoadData();
				}
				IList<CustomAttribute> values = this.items.Values;
				if (index < 0 || index >= values.Count)
				{
                    throw new ArgumentOutOfRangeException("index", FrameProjectResources.CustomAttributes003);	// The attribute with the specified name does not exist.
				}
				CustomAttribute result = values[index];
				return result.Value;
			}

			set
			{
				if (this.dirty)
				{
					this.LoadData();
				}
				// The index refers to name order, which includes both persisted and non-persisted
				// entries.
				IList<CustomAttribute> values = this.items.Values;
                if (index < 0 || index >= values.Count)
                {
                    throw new ArgumentOutOfRangeException("index", FrameProjectResources.CustomAttributes003);	// The attribute with the specified name does not exist.
                }
                CustomAttribute ca = values[index];
				if (ca.IsPersisted && this.adapter.Helper.AccessMode == DataAccessModeEnum.ReadOnly)
				{
                    throw new InvalidDataAccessModeException(this, FrameProjectResources.CustomAttributes005);        // In the wrong data access mode for this operation.
				}
				ca.Value = value;
				if (ca.IsPersisted)
				{
					this.WriteValueToDatabase(ca.Name);
				}
				this.customEvents.OnAttributeChanged(this, ca.Name);
			}
		}

		/// <summary>
		/// 	Gets the number of elements in the collection.
		/// </summary>
		/// <returns>
		/// 	The number of elements in the collection.
		/// </returns>
		public virtual int Count()
		{
			if (this.dirty)
			{
				this.LoadData();
			}
			return this.items.Count;
		}

		/// <summary>
		/// 	Gets a typed enumerator for a collection of custom attributes.
		/// </summary>
		/// <returns>
		/// 	A typed enumerator for the collection.
		/// </returns>
		public virtual IEnumerator GetEnumerator()
		{
			// This does not reload when dirty, so it may list values that are out of date.
			return this.items.Values.GetEnumerator();
		}

		/// <summary>
		/// 	Determines if a custom attribute exists.
		/// </summary>
		/// <param name="name">
		/// 	The name of the attribute to search for.
		/// </param>
		/// <returns>
		/// 	true if the attribute exists; otherwise false.
		/// </returns>
		public bool Exists(string name)
		{

			if (this.dirty)
			{
				this.LoadData();
			}
			return this.items.ContainsKey(name);
		}

		/// <summary>
		/// 	Creates a new custom attribute.
		/// </summary>
		/// <param name="name">
		/// 	Name of the new attribute.
		/// </param>
		/// <param name="val">
		/// 	Value of the new attribute.
		/// </param>
		/// <param name="persist">
		/// 	Determines if the attribute is persisted to the database.
		/// </param>
		/// <exception cref="System.ArgumentNullException">
		/// 	Name is null or empty.
		/// </exception>
		/// <exception cref="InvalidDataAccessModeException">
		/// 	The Runtime Framework is the wrong data access mode.
		/// </exception>
		public virtual void Add(string name, string val, bool persist)
		{
			if (name == null)
			{
                throw new ArgumentNullException("name", FrameProjectResources.CustomAttributes009);	// Please specify an attribute name. or The specified attribute name is null or empty.
			}
			// A null name throws ArgumentNullException, but an empty name throws
			// InvalidOperationException.
			if (name.Length == 0)
			{
                throw new InvalidOperationException(FrameProjectResources.CustomAttributes009);	// Please specify an attribute name. or The specified attribute name is null or empty.
			}
			// Checked before reloading, so a persisted add in read-only mode fails without
			// touching state.
			if (persist && this.adapter.Helper.AccessMode == DataAccessModeEnum.ReadOnly)
			{
                throw new InvalidDataAccessModeException(this, FrameProjectResources.CustomAttributes001);
			}
			if (this.dirty)
			{
				this.LoadData();
			}

			if (this.items.ContainsKey(name))
			{
                string message = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.CustomAttributes002, name);
				throw new RuntimeFrameException(this, message);
			}
            
            CustomAttribute ca = new CustomAttribute(name, val, persist);

			// The item is added before the database write because ToXml serializes the current
			// contents of items. Without this, the new attribute would be left out of the XML.
			this.items.Add(name, ca);
			if (persist)
			{
				try
				{
					this.WriteValueToDatabase(name);
				}
				catch (DBAdapterRecordLockException)
				{
					// Remove the item from the collection but pass the exception back to the
					// caller.
					this.items.Remove(name);
					// Only lock and write failures roll back the add. Any other exception leaves
					// the item in place and no event is raised.
					throw;
				}
				catch (DBAdapterRecordWriteException)
				{
					// Remove the item from the collection but pass the exception back to the
					// caller.
					this.items.Remove(name);
					throw;
				}
			}
			this.customEvents.OnAttributeAdded(this, name);
		}

		/// <summary>
		/// 	Removes an existing custom attribute.
		/// </summary>
		/// <param name="name">
		/// 	Name of attribute to remove.
		/// </param>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// 	The attribute name passed in is not supported.
		/// </exception>
		/// <exception cref="InvalidDataAccessModeException">
		/// 	The Runtime Frame is in the wrong data access mode.
		/// </exception>
		public virtual void Remove(string name)
		{
			if (this.dirty)
			{
				this.LoadData();
			}
			if (!this.items.ContainsKey(name))
			{
                throw new ArgumentOutOfRangeException("name", FrameProjectResources.CustomAttributes003);	// The attribute with the specified name does not exist.
			}
			CustomAttribute ca = this.items[name];
			if (ca.IsPersisted && this.adapter.Helper.AccessMode == DataAccessModeEnum.ReadOnly)
			{
                throw new InvalidDataAccessModeException(this, FrameProjectResources.CustomAttributes004);	// In the wrong data access mode for this operation.
			}
			// Removing first keeps the attribute out of the XML that gets written. On failure the
			// attribute is added back so memory matches the database.
			this.items.Remove(name);
			if (ca.IsPersisted)
			{
				try
				{
					this.WriteValueToDatabase(name);
				}
				catch (DBAdapterRecordLockException)
				{
					// Add the item to the collection back so our state stays valid but 
					// pass the exception back to the caller.
					this.items.Add(name, ca);
					throw;
				}
				catch (DBAdapterRecordWriteException)
				{
					// Add the item to the collection back so our state stays valid but 
					// pass the exception back to the caller.
					this.items.Add(name, ca);
					throw;
				}
			}
			this.customEvents.OnAttributeRemoved(this, name);
		}

        #endregion

        #region Serialization/Deserialization and Data Access

        /// <summary>
		/// 	Serializes custom project data to Xml.
		/// </summary>
		/// <returns>
		/// 	Custome attributes serialized as Xml.
		/// </returns>
		private string ToXml()
		{
			XmlDocument doc = new XmlDocument();
			XmlElement nameRoot = doc.CreateElement(OtherResourceHelper.CustomAttributesTagName);
			doc.AppendChild(nameRoot);
			// Only persisted entries are written. Names go through EncodeName and values through
			// EncodeNmToken. For example, a value "a b" is stored as "a_x0020_b".
			for (int i = 0; i < this.items.Count; i++)
			{
				CustomAttribute c = this.items.Values[i];
				if (c.IsPersisted)
				{
					XmlElement element = doc.CreateElement(OtherResourceHelper.CustomAttributeTagName);

					XmlAttribute nameAttr = doc.CreateAttribute(OtherResourceHelper.CustomAttributeNameTagName);
					nameAttr.Value = XmlConvert.EncodeName(c.Name);
					element.Attributes.Append(nameAttr);

					XmlAttribute valAttr = doc.CreateAttribute(OtherResourceHelper.CustomAttributeValueTagName);
					valAttr.Value = string.IsNullOrEmpty(c.Value) ? string.Empty : XmlConvert.EncodeNmToken(c.Value);
					element.Attributes.Append(valAttr);

					XmlAttribute scopeAttr = doc.CreateAttribute(OtherResourceHelper.CustomAttributeScopeTagName);
					scopeAttr.Value = c.IsPersisted.ToString();
					element.Attributes.Append(scopeAttr);

                    // The root element was just appended, so this is always true here.
                    if (doc.DocumentElement != null)
                    {
                        doc.DocumentElement.AppendChild(element);
                    }
                }
            }
            return doc.InnerXml;
		}

		/// <summary>
		/// 	Deserializes custom project data from Xml.
		/// </summary>
		/// <param name="value">
		/// 	Custom attributes serialized as Xml.
		/// </param>
		private void FromXml(string value)
		{
			XmlDocument doc = new XmlDocument();
			// A null resolver stops external entities or DTDs from being fetched while the stored
			// XML is parsed.
			doc.XmlResolver = null;
			XmlNodeList nodes = null;

			try
			{
				doc.LoadXml(value);
				// The path is relative to the document node, so it selects each attribute
				// element under the root element.
				nodes = doc.SelectNodes(OtherResourceHelper.CustomAttributesTagName + "/" + OtherResourceHelper.CustomAttributeTagName);
			}
			catch (XmlException ex)
			{
                // Malformed XML is logged and yields no persisted attributes instead of throwing.
                this.LogEvent(LogEventTypeEnum.Error, "The Custom Attribute XML is not valid" + "\r\n" + ex.Message + "\r\n" + "Unable to load custom attributes");
			}
			if (nodes == null || nodes.Count == 0)
			{
				return;
			}

            foreach (XmlNode node in nodes)
            {
                XmlElement e = node as XmlElement;
                if (e != null)
                {                    
                    XmlAttribute attr = e.GetAttributeNode(OtherResourceHelper.CustomAttributeNameTagName);
                    if (attr != null)
                    {
                        // Values were written with EncodeNmToken and are decoded here with
                        // DecodeName. Both use the same _xHHHH_ escapes.
                        string name = XmlConvert.DecodeName(attr.Value) ?? string.Empty;

                        attr = e.GetAttributeNode(OtherResourceHelper.CustomAttributeValueTagName);
                        string val = string.Empty;
                        if (attr != null)
                        {
                            val = XmlConvert.DecodeName(attr.Value);
                        }
                        bool persist = false;
                        attr = e.GetAttributeNode(OtherResourceHelper.CustomAttributeScopeTagName);
                        if (attr != null)
                        {
                            // The flag is lowercased so that "True", as written by bool.ToString,
                            // passes XmlConvert.ToBoolean, which accepts only lowercase
                            // "true"/"false" or 1/0.
                            persist = XmlConvert.ToBoolean(attr.Value.ToLower(CultureInfo.InvariantCulture));
                        }
                        CustomAttribute ca = new CustomAttribute(name, val, persist);
                        // Add throws on a name that is already present. That includes a
                        // non-persisted entry that was kept through the reload with the same name.
                        this.items.Add(name, ca);
                    }
                }
            }
        }

		/// <summary>
		/// 	Writes changes to custom project attributes to the database.
		/// </summary>
        /// <param name="customAttributeName">
        ///     The attribute name
        /// </param>
		private void WriteValueToDatabase(string customAttributeName)
		{
			string value = this.ToXml();
			// Writes the persisted XML, then raises change notifications for the category and for
			// the named attribute.
			this.adapter.CustomAttributesXml = value;
			this.adapter.TriggerDataChangedEvent(OtherResourceHelper.CustomAttributesTagName, customAttributeName);
			this.adapter.OnDataChanged(OtherResourceHelper.CustomAttributesTagName);
		}

		/// <summary>
		/// 	Retrieves custom project data from the database.
		/// </summary>
		private void LoadData()
		{
			string value = string.Empty;
			try
			{
				// A failure while reading is logged and the current entries are kept. The dirty
				// flag is left as it is, so the load is tried again on the next access.
				value = this.adapter.CustomAttributesXml;
			}
			catch (Exception ex)
			{
                this.LogEvent(LogEventTypeEnum.Error, "Unable to load custom attributes" + "\r\n" + ex.Message);
                return;
            }
            // Only persisted entries are cleared. In-memory entries stay, because the database
            // never holds them.
            this.ClearAttributes(true);
			if (!string.IsNullOrEmpty(value))
			{
				this.FromXml(value);
			}
			this.dirty = false;
		}

        /// <summary>
        /// Removes the custom attributes.
        /// </summary>
        /// <param name="onlyPersisted">
        /// Ture if only persisted custom attributes should be removed. False to call clear.
        /// </param>
        private void ClearAttributes(bool onlyPersisted)
        {
            if (!onlyPersisted)
            {
                this.items.Clear();
            }
            else
            {
                // Iterates over a copy because removing from items while enumerating it would
                // shift indices.
                SortedList<string, CustomAttribute> snapshot = new SortedList<string, CustomAttribute>(this.items);
                for (int i = 0; i < snapshot.Count; i++)
                {
                    CustomAttribute item = snapshot.Values[i];
                    if (item.IsPersisted)
                    {
                        this.items.Remove(item.Name);
                    }
                }
            }
        }

		private void NotificationOfChanges(object sender, UserInformation user, string dataCategory, string dataSubCategory)
		{
			// Only changes in the custom-attribute category mark the data stale. The data reloads
			// lazily on the next access, not here.
			if (dataCategory != OtherResourceHelper.CustomAttributesTagName) return;
			this.dirty = true;
			this.customEvents.OnAttributeChanged(this, dataSubCategory);
		}

        #endregion


        #region IDisposable Members

        public void Dispose()
        {
            // The RecordChanged handler stays attached to the adapter after dispose. Any later
            // call that reaches the adapter will throw NullReferenceException.
            this.adapter = null;
            GC.SuppressFinalize(this);
        }

        #endregion

        #region CustomAttribute
        private sealed class CustomAttribute
        {
            private string name;
            private string value;
            private bool isPersisted;


            /// <summary>
            /// Create a new instance of a Custom Attribute.
            /// </summary>
            /// <param name="name">
            /// Name of the custom attribute.
            /// </param>
            /// <param name="value">
            /// Value of the custom attribute.
            /// </param>
            /// <param name="persisted">
            /// Specifies whether the custom attribute should be saved to the database.
            /// </param>
            public CustomAttribute(string name, string value, bool persisted)
            {
                this.Name = name;
                this.Value = value;
                this.IsPersisted = persisted;
            }

            public string Name
            {
                get { return this.name; }
                private set { this.name = value; }
            }

            public string Value
            {
                get { return this.value; }
                set { this.value = value; }
            }

            public bool IsPersisted
            {
                get { return this.isPersisted; }
                private set { this.isPersisted = value; }
            }

            public override string ToString()
            {
                return this.Name + ": " + this.Value;
            }
        }
        #endregion
    }
}
