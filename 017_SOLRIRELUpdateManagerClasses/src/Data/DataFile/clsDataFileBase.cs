/*
 * Loads and saves an update-manager data file: an XML document whose root element PWUPDATEMANAGER
 * carries a LastUpdate attribute and the child items parsed by the item base class.
 * FactoryLoadFromServer builds the concrete file type by reflection, fetches its XML with an HTTP
 * GET and parses it. FactoryLoadSubStructureFromServer walks the items of a parent node, downloads
 * the file each item points to, and copies that file's items into the item, together with a local
 * state item that records any failure. The LoadData overloads store the bare file name, clear the
 * items and then parse; SaveDataToFile later writes under that same name.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Text;
using System.Xml;

using SOLRIREL.UpdateManager.Classes.Data.DataItem;
using SOLRIREL.UpdateManager.Classes.General;
using JALREFEN.Interfaces;
using JALREFEN.Exceptions;

namespace SOLRIREL.UpdateManager.Classes.Data.DataFile
{
    public abstract class clsDataFileBase : clsDataItemBase
    {
        #region Fields

        internal const string CFILEEXTENSION = ".pwupd";
        private const string CLASTUPDATE = "LastUpdate";

        private string m_Filename = "";
        private DateTime? m_LastUpdate = null;
        private bool m_LocalFile;

        #endregion

        #region Factory-Method

        public static T FactoryLoadFromServer<T>(clsPWUpdateManager updatemanager, string address)
            where T : clsDataFileBase
        {
            // T must have a public constructor taking only the update manager, as each concrete
            // file class here has.
            T datafile = (T)Activator.CreateInstance(typeof(T), updatemanager);
            clsHttpRequestResult requestresult =
                clsHttpHelper.Request(new Uri(address), "GET", null, null, null, null);
            // The HTTP helper reports a failure in the result instead of throwing, so it is
            // rethrown here before any parsing is attempted.
            if (requestresult.Exception != null)
            {
                throw requestresult.Exception;
            }

            // The last path segment becomes Filename and Hashkey; for example, an address ending
            // in "/x/servers.pwupd" gives "servers.pwupd".
            datafile.LoadData(Path.GetFileName(address), requestresult.Response);
            return datafile;
        }

        public static void FactoryLoadSubStructureFromServer<DataItem, DataFile>(clsDataItemBase file,
            IQuaneVelWindow1 wnd = null, float progress = 0, float progressrange = 100)
            where DataItem : clsDataItemBase
            where DataFile : clsDataFileBase
        {
            // GetItems returns a new list, so this loop runs over a snapshot of the parent's
            // children.
            foreach (DataItem item in file.GetItems<DataItem>())
            {

                DataFile datafile = null;
                Exception caughtexception = null;
                try
                {

                    // If the item has no file child yet, GetItem creates one and adds it to the
                    // item.
                    clsDataItemFile itemFile = item.GetItem<clsDataItemFile>();

                    if (wnd != null)
                    {
                        Uri itemAddress = new Uri(itemFile.Address);

                        // Each item advances progress by an equal share before it is reported:
                        // with progress 0, range 100 and 4 items, the reports are 25, 50, 75 and
                        // 100.
                        if (progressrange > 0)
                        {
                            progress = progress + (progressrange / file.GetItems<DataItem>().Count);
                        }
                        wnd.BeginProgress(progress, "Read information from " + itemAddress.Host, null, null);
                        // The cancel exception is caught below like any other failure, so it is
                        // recorded on this item and the loop goes on to the next item.
                        if (wnd.ProgressCancellationToken.IsCancellationRequested)
                        {
                            throw new QuaneVelExceptionUserCancel();
                        }
                    }

                    datafile = FactoryLoadFromServer<DataFile>(file.UpdateManager, itemFile.Address);
                }
                catch (Exception e)
                {
                    caughtexception = e;
                }

                // Overload resolution picks SetItem<T> with T as clsDataItemLocalState, so any
                // earlier local state of the item is removed first; a null exception marks a
                // successful load.
                item.SetItem(new clsDataItemLocalState(file.UpdateManager, null, caughtexception), null);
                if (caughtexception == null)
                {
                    // pair.Value is typed as the base class, so the non-generic SetItem is used:
                    // it keeps the original key, overwrites an entry with the same key, and throws
                    // if the runtime type is not in the item's table.
                    foreach (var pair in datafile.ItemList)
                    {
                        item.SetItem(pair.Value, pair.Key);
                    }
                }
            }
        }

        #endregion

        /// <summary>
        /// Every file node gets the fixed Id "DataFileBase"; the subclass supplies the table of
        /// element names it may contain.
        /// </summary>
        public clsDataFileBase(clsPWUpdateManager updatemanager, Dictionary<string,
            clsSupportedType> supportedtypelist)
            : base(updatemanager, "DataFileBase", supportedtypelist)
        {
        }

        #region Functions

        #region Loading

        public void LoadData(string filename, string data)
        {
            // Only the name part is kept, so SaveDataToFile can combine it with any target
            // directory.
            m_Filename = Path.GetFileName(filename);
            ResetData();

            XmlDocument xmldoc = new XmlDocument();
            // LoadXml throws on malformed text, and by then the items have already been cleared.
            xmldoc.LoadXml(data);
            LoadData(xmldoc);
        }

        public void LoadData(string filename)
        {
            m_Filename = Path.GetFileName(filename);
            ResetData();

            XmlDocument xmldoc = new XmlDocument();
            xmldoc.Load(filename);
            LoadData(xmldoc);
        }

        /// <summary>
        /// Only the first root element named PWUPDATEMANAGER is parsed; if there is none, the items
        /// stay empty and LastUpdate keeps its previous value.
        /// </summary>
        private void LoadData(XmlDocument xmldoc)
        {
            foreach (object rootnode in xmldoc.ChildNodes)
            {
                XmlElement rootelement = rootnode as XmlElement;
                if ((rootelement != null) && (rootelement.Name == "PWUPDATEMANAGER"))
                {
                    LoadData(rootelement, m_LocalFile);
                    // A missing attribute, or one that matches none of the date formats, gives
                    // null.
                    m_LastUpdate = GetAttributeValue(rootelement, CLASTUPDATE, (DateTime?)null);
                    break;
                }
            }
        }

        #endregion

        #region Saving

        public void SaveDataToFile(string path)
        {
            string pathname = Path.Combine(path, m_Filename);

            // The using block disposes the writer, so the file is closed before its access rights
            // are changed below.
            using (XmlTextWriter wrt = new XmlTextWriter(pathname, Encoding.UTF8))
            {
                wrt.Indentation = 2;
                wrt.Formatting = Formatting.Indented;

                SaveData(wrt);
            }
            PWUtil5.clsFile.AllowAllAccess(pathname);
        }

        protected override void SaveData(XmlTextWriter wrt)
        {
            wrt.WriteStartElement("PWUPDATEMANAGER");
            // LastUpdate has to be written first: base.SaveData writes the Id attribute and then
            // the child elements, and no attribute can follow child content. A null LastUpdate is
            // left out.
            WriteAttributeValue(wrt, CLASTUPDATE, this.m_LastUpdate);

            base.SaveData(wrt);

            wrt.WriteEndElement();
        }

        #endregion

        #endregion

        #region Properties

        /// <summary>
        /// Defaults to the file name; subclasses may override it.
        /// </summary>
        public virtual string Hashkey
        {
            get { return m_Filename; }
        }

        public string Filename
        {
            get { return m_Filename; }
            set { m_Filename = value; }
        }

        public DateTime? LastUpdate
        {
            get { return m_LastUpdate; }
        }

        public bool LocalFile
        {
            get { return m_LocalFile; }
            set { m_LocalFile = value; }
        }

        #endregion

    }
}
