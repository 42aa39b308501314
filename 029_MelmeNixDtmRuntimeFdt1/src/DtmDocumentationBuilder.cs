/*
 * Turns documentation from an FDT 1.x DTM into XML or HTML text. GetDocument asks the DTM for
 * documentation, using a function-call request built for the operation phase that is valid for the
 * container's supported FDT version. It then validates the answer and returns it with a namespace
 * manager. GetDocumentationXml returns the validated document's markup, and GetDocumentationHtml
 * runs it through an XSL stylesheet. Both return an empty string when the DTM returns nothing.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    using System;
    using System.Security;
    using System.Security.Permissions;
    using System.Xml;
    using System.Xml.Xsl;
    using MelmeNix.DtmRuntime.Fdt1.Project;
    using MelmeNix.DtmRuntime.Fdt1.Resources;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Utilities.Fdt1;
    using ElveLin.Interfaces;


    /// <summary>
    /// Represents a Fdt 1.2. Version Documentation Builder
    /// <remarks> Container Component</remarks>
    /// </summary>
    internal class DtmDocumentationBuilder : BaseAspectsFdt1
    {
        #region Constructors

        protected internal DtmDocumentationBuilder(DtmContainerBaseFdt1 dtmContainer)
            : base(dtmContainer)
        {
            // Read once at construction; every later GetDocument call uses this value to pick the
            // operation phase.
            this.fdt1Version = dtmContainer.DtmData.DeviceTypeInfo.SupportedFDTVersion;
        }
        #endregion

        #region Fields

        private readonly FDTVersion fdt1Version;

        #endregion

        #region Public Methods

        public string GetDocumentationXml(global::Ralronex.Fdt100.IDtmDocumentation dtmDocumentation, string functionName)
        {
            XmlNamespaceManager nsmgr;
            XmlDocument xmlData = this.GetDocument(dtmDocumentation, functionName, out nsmgr);

            if (xmlData == null)
            {
                return string.Empty;
            }

            return xmlData.OuterXml;
        }

        public string GetDocumentationHtml(global::Ralronex.Fdt100.IDtmDocumentation dtmDocumentation, string functionName, string xslFileID)
        {
            XmlNamespaceManager nsmgr;
            XmlDocument xmlData = this.GetDocument(dtmDocumentation, functionName, out nsmgr);

            if (xmlData == null)
            {
                return string.Empty;
            }

            // A DocumentInfo/XslFileID element in the document overrides the caller's xslFileID.
            // Its inner XML is the stylesheet content itself, because it is read below through a
            // StringReader, not opened as a file.
            XmlElement xslID = (XmlElement)xmlData.SelectSingleNode(@"0:DocumentInfo/0:XslFileID", nsmgr);

            if (xslID != null)
            {
                xslFileID = xslID.InnerXml;
            }

            XmlTextReader xslReader;

            try
            {
                // The resolver for the stylesheet reader is wrapped in a permission set that
                // starts empty and carries a WebPermission with no rights, and DTDs in the
                // stylesheet text are prohibited.
                PermissionSet ps = new PermissionSet(PermissionState.None);
                ps.AddPermission(new System.Net.WebPermission(PermissionState.None));

                XmlSecureResolver xsr = new XmlSecureResolver(new XmlUrlResolver(), ps);

                xslReader = new XmlTextReader(new System.IO.StringReader(xslFileID)) { ProhibitDtd = true, XmlResolver = xsr };
            }
            catch (Exception ex)
            {
                // Only failures while setting up the reader end up here. The reader does not parse
                // on construction, so malformed stylesheet text surfaces later from Load without
                // this wrapping.
                throw new ArgumentException(DtmContainerResources.DTMDocumentationBuilder001, "xslFileID", ex);
            }

            var xslFile = new XslTransform();
            // No evidence is given, so script blocks and the document() function in the stylesheet are not processed.
            xslFile.Load(xslReader, null, null);

            using (var sw = new System.IO.StringWriter(System.Globalization.CultureInfo.InvariantCulture))
            {
                // The output goes into an invariant-culture StringWriter, and its text is the HTML
                // result.
                xslFile.Transform(xmlData, null, sw, null);
                return sw.ToString();
            }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Gets the documentation from DTM and validates is.
        /// </summary>
        protected XmlDocument GetDocument(global::Ralronex.Fdt100.IDtmDocumentation dtm, string functionName, out XmlNamespaceManager nsmgr)
        {
            // Determine the Document Operation Phase
            var operationPhase = this.UserInformation.GetValidOperationPhase(this.fdt1Version);

            // The request carries only the function name and the operation phase; the second
            // argument is passed as null.
            string xmlData = XmlFunctions.CreateFunctionCallXml(functionName, null, operationPhase);
            
            // Get the Documentation from DTM and validate them
            var doc = dtm.GetDocumentation(xmlData);

            // On a null or empty answer, nsmgr is also null, so callers must test the returned
            // document before using nsmgr.
            if (string.IsNullOrEmpty(doc))
            {
                nsmgr = null;
                return null;
            }

            // This is a plain text replacement done before validation. It only matches the exact
            // spelling with double quotes and no spaces, so HrefStandAlone='yes' or HrefStandAlone
            // = "yes" stays unchanged.
            doc = doc.Replace("HrefStandAlone=\"yes\"", "HrefStandAlone=\"no\"");

            // The validator parses and checks the text and supplies the namespace manager that the
            // XPath queries in this class use.
            var docValidator = this.IocContainer.Resolve<IFdt1Validator>(true);

            var xmlDoc = docValidator.ValidateXmlDataDocument(doc, out nsmgr);

            // These prefixes are added after validation, so callers can use Bmt, cat and xsi in
            // XPath queries against the returned document.
            nsmgr.AddNamespace("Bmt", "urn:fdt:bmt");
            nsmgr.AddNamespace("cat", "urn:de:hartcomm:fdt1:DTM_Catalog");
            nsmgr.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance");

            return xmlDoc;
        }
        #endregion
    }
}
