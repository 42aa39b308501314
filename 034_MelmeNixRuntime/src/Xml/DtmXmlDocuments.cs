/*
 * The classes hold the FDT 1.2 XML documents that DTMs exchange and the elements of a DTM's
 * function document. FDTXmlDocument keeps the XML text together with its parsed DOM. Its setter
 * parses first and stores both only after parsing succeeds. Only the text is serialized, so a
 * deserialized instance has a null DOM. Function document elements form a tree: each one is given
 * its parent when it is built and is attached to that parent by AddChild, and Children hands out a
 * copy of the list.
 */
using System;
using System.Xml;

namespace MelmeNix.Runtime.Xml
{
    /// <summary>Base of the FDT 1.2 XML documents that DTMs exchange: the XML text and its DOM.</summary>
    [Serializable]
    public abstract class FDTXmlDocument
    {
        /// <summary>
        /// The XML text. It is the only state of the document that is serialized.
        /// </summary>
        private string fdtXml;

        /// <summary>
        /// Excluded from serialization, so this field is null after deserialization until a derived
        /// class sets FdtXml again.
        /// </summary>
        [NonSerialized]
        private XmlDocument fdtXmlDomDocument;

        /// <summary>
        /// Leaves both the text and the DOM null until a derived class assigns FdtXml.
        /// </summary>
        protected FDTXmlDocument()
        {
        }

        protected FDTXmlDocument(string xml)
        {
            // Assigning through the setter parses the text at construction, so malformed XML makes
            // the constructor throw.
            FdtXml = xml;
        }

        /// <summary>The XML text; setting it parses the text into <see cref="FDTXmlDOMDocument"/>.</summary>
        public string FdtXml
        {
            get { return fdtXml; }

            protected set
            {
                // The text is parsed into a fresh document before any field changes. If LoadXml
                // throws, both fields keep their former values, so the text and the DOM never
                // describe different XML.
                var document = new XmlDocument();
                document.LoadXml(value);
                fdtXml = value;
                fdtXmlDomDocument = document;
            }
        }

        public XmlDocument FDTXmlDOMDocument
        {
            // Returns the same DOM instance on every call. Edits a caller makes to it are not
            // written back to FdtXml, so the two can drift apart.
            get { return fdtXmlDomDocument; }
        }
    }

    /// <summary>A DTM's parameter document.</summary>
    [Serializable]
    public class DTMParameterXml : FDTXmlDocument
    {
        public DTMParameterXml(string xml) : base(xml) { }
    }

    /// <summary>A list of instance or device data items with their values.</summary>
    [Serializable]
    public class DTMItemListXml : FDTXmlDocument
    {
        public DTMItemListXml(string xml) : base(xml) { }
    }

    /// <summary>A selection of data items to read.</summary>
    [Serializable]
    public class DTMItemSelectionListXml : FDTXmlDocument
    {
        public DTMItemSelectionListXml(string xml) : base(xml) { }
    }

    /// <summary>The list of data items a DTM offers.</summary>
    [Serializable]
    public class DTMItemInfoListXml : FDTXmlDocument
    {
        public DTMItemInfoListXml(string xml) : base(xml) { }
    }

    /// <summary>A document entry of a DTM's function document.</summary>
    public class DTMDocument : DTMFunctionBaseElement
    {
        /// <summary>
        /// The description is passed to the base as both Name and Description. The DtmIds array is
        /// stored by reference, and AllDtms is not checked against it.
        /// </summary>
        public DTMDocument(string functionId, string description, DTMFunctionBaseElement parent, string catalogReference, string[] dtmIds, bool allDtms, XmlNode node)
            : base(description, functionId, description, parent, node)
        {
            CatalogReference = catalogReference;
            DtmIds = dtmIds;
            AllDtms = allDtms;
        }

        public string CatalogReference { get; private set; }

        public string[] DtmIds { get; private set; }

        public bool AllDtms { get; private set; }
    }

    /// <summary>A function entry of a DTM's function document.</summary>
    public class DTMFunction : DTMFunctionBaseElement
    {
        /// <summary>
        /// The ApplicationIds array is stored by reference, so later changes to it by the caller
        /// show through the property.
        /// </summary>
        public DTMFunction(string name, string functionId, string description, DTMFunctionBaseElement parent, bool isDefaultService, bool isBlocking, int rank, string scope, bool isOptional, Fdt.Dtm.Functions.ApplicationId[] applicationIds, DTMFunctionStatus status, XmlNode node)
            : base(name, functionId, description, parent, node)
        {
            IsDefaultService = isDefaultService;
            IsBlocking = isBlocking;
            Rank = rank;
            Scope = scope;
            IsOptional = isOptional;
            ApplicationIds = applicationIds;
            Status = status;
        }

        public bool IsDefaultService { get; private set; }

        public bool IsBlocking { get; private set; }

        public int Rank { get; private set; }

        public string Scope { get; private set; }

        public bool IsOptional { get; private set; }

        public Fdt.Dtm.Functions.ApplicationId[] ApplicationIds { get; private set; }

        public DTMFunctionStatus Status { get; private set; }
    }

    /// <summary>A standard function entry of a DTM's function document.</summary>
    public class DTMStandardFunction : DTMFunctionBaseElement
    {
        public DTMStandardFunction(string name, string functionId, string description, DTMFunctionBaseElement parent, bool isLocal, bool isPredefined, int rank, string scope, Fdt.Dtm.Functions.ApplicationId applicationId, DTMFunctionStatus status, XmlNode node)
            : base(name, functionId, description, parent, node)
        {
            IsLocal = isLocal;
            IsPredefined = isPredefined;
            Rank = rank;
            Scope = scope;
            ApplicationId = applicationId;
            Status = status;
        }

        public bool IsLocal { get; private set; }

        public bool IsPredefined { get; private set; }

        public int Rank { get; private set; }

        public string Scope { get; private set; }

        public Fdt.Dtm.Functions.ApplicationId ApplicationId { get; private set; }

        public DTMFunctionStatus Status { get; private set; }
    }

    /// <summary>An element of a DTM's function document; groups hold their child elements.</summary>
    public class DTMFunctionBaseElement
    {
        /// <summary>
        /// Filled only by AddChild. The list keeps the order of the calls and does not reject
        /// duplicates.
        /// </summary>
        private readonly System.Collections.Generic.List<DTMFunctionBaseElement> children = new System.Collections.Generic.List<DTMFunctionBaseElement>();

        protected DTMFunctionBaseElement()
        {
        }

        protected DTMFunctionBaseElement(string name, string functionId, string description, DTMFunctionBaseElement parent, XmlNode node)
        {
            Name = name;
            FunctionId = functionId;
            Description = description;
            Parent = parent;
            Node = node;
        }

        public string Name { get; private set; }

        public string FunctionId { get; private set; }

        public string Description { get; private set; }

        public DTMFunctionBaseElement Parent { get; private set; }

        public XmlNode Node { get; private set; }

        public DTMFunctionBaseElement[] Children
        {
            // Copies the list on each call. Changing the returned array does not change the tree,
            // but every read allocates a new array.
            get { return children.ToArray(); }
        }

        public void AddChild(DTMFunctionBaseElement child)
        {
            // Does not set the child's Parent and does not check it. The caller must pass this
            // element as the child's parent when constructing it, or Parent and Children will
            // disagree.
            children.Add(child);
        }
    }

    /// <summary>The status flags of a function element; a deprecated element has no status.</summary>
    public class DTMFunctionStatus
    {
        /// <summary>
        /// All four flags stay false. This is the status given to an element that has none.
        /// </summary>
        public DTMFunctionStatus()
        {
        }

        public DTMFunctionStatus(bool isBoardMemberPreview, bool isExceptionHandling, bool isDefaultConfigData, bool isPersistence)
        {
            IsBoardMemberPreview = isBoardMemberPreview;
            IsExceptionHandling = isExceptionHandling;
            IsDefaultConfigData = isDefaultConfigData;
            IsPersistence = isPersistence;
        }

        public bool IsBoardMemberPreview { get; private set; }

        public bool IsExceptionHandling { get; private set; }

        public bool IsDefaultConfigData { get; private set; }

        public bool IsPersistence { get; private set; }

        /// <summary>The function is shown checked (a switch function that is on).</summary>
        public bool IsChecked { get; set; }
    }
}
