using System;
using System.Xml;
using System.Xml.Schema;
using System.IO;
using System.Net;
using System.Security;
using System.Security.Permissions;
using System.Collections.ObjectModel;
using MelmeNix.DtmRuntime.Fdt1.PlatformDependent;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MSXML2;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// This FDT Validator will validate all Fdt Schemas against the Microsoft.Net libraries.
    /// http://msdn.microsoft.com/en-us/library/4tw193zx.aspx
    /// Since Microsoft.net libraries lack full support of the entire C14N Standard ( http://www.w3.org/TR/2001/REC-xml-c14n-20010315#Prohibit ) 
    /// backup solutions are performed against the MSXML2 version 6.0 dll ( http://msdn.microsoft.com/en-us/library/ms762722.aspx )
    /// </summary>
    internal partial class FdtValidator : IFdt1Validator
    {
        #region private
        /// <summary>The FDT 1.2 schemas' namespaces are "x-schema:" and the schema file's name.</summary>
        private const string FdtValidationNamespacePrefix = "x-schema:";

        /// <summary>
        /// Both the System.Xml collection and the MSXML cache below get every schema, under the
        /// same namespace key, so the two validation passes in LoadData check against the same set.
        /// </summary>
        private readonly XmlSchemaCollection _xsdSchemas;
        private readonly IXMLDOMSchemaCollection _xsdSchemaCollection;
        private readonly bool _bValidateSchemaAvailable;
        private readonly string _schemasPath;
        private readonly IComFactory _factory;
        private readonly PermissionSet _permissions;
        #endregion

        #region constructor
        /// <summary>
        /// Validator Constructor.
        /// </summary>
        /// <param name="xmlSchemaPath">Path to the folder where all the validation xml Schemas are located.</param>
        /// <param name="doValidation">true if schema validation should be done, otherwize false</param>
        /// <param name="factory">a com factory to be used</param>
        internal FdtValidator(string xmlSchemaPath, bool doValidation, IComFactory factory)
        {
            // Path checks run only when validation is requested; with doValidation false a null or
            // missing path is accepted and stored as it is.
            if (doValidation)
            {
                if (string.IsNullOrEmpty(xmlSchemaPath))
                {
                    if (xmlSchemaPath == null)
                    {
                        throw new ArgumentNullException("xmlSchemaPath", RuntimeFrameResources.ArgumentNullExceptionInvalidXmlSchemaPath);
                    }
                    throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidXmlSchemaPath, "xmlSchemaPath");
                }

                if (!Directory.Exists(xmlSchemaPath))
                {
                    throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidXmlSchemaPath, "xmlSchemaPath");
                }
            }

            _factory = factory; 
            
            _bValidateSchemaAvailable = doValidation;

            //Create a collection of all the schemas loaded from the xdr schema path
            _xsdSchemas = new XmlSchemaCollection();

            //create schema collection
            _xsdSchemaCollection = CreateXMLDOMSchemaCollection();

            // Schemas are loaded only after both collections exist, because AddSchema writes to
            // both of them.
            if (_bValidateSchemaAvailable)
            {
                //add schemas to collection
                AddSchemas(xmlSchemaPath);
            }

            _schemasPath = xmlSchemaPath;

            // An empty permission set with a no-access WebPermission keeps the secure resolvers
            // below from fetching anything from the network.
            _permissions = new PermissionSet(PermissionState.None);
            _permissions.AddPermission(new WebPermission(PermissionState.None));
        }
        #endregion

        #region internal methods

        /// <summary>
        /// This method performs the validation of the data against the xml schemas, and then builds a platform independent xmltextreader
        /// </summary>
        /// <param name="xmlData">xml Data to validate</param>
        /// <returns></returns>
        public XmlTextReader ValidateXmlDataReader(string xmlData)
        {
            //validate xml structure against schemas
            if (_bValidateSchemaAvailable)
            {
                // The document and reader this produces are thrown away; the call only serves to
                // throw when the data fails validation.
                XmlTextReader textReader;
                XmlNamespaceManager manager;
                LoadData(xmlData, out textReader, out manager);
            }

            // A fresh reader is built from the untouched input, so the text edits made inside
            // LoadData never reach the caller.
            var fdtReader = new XmlTextReader(new StringReader(xmlData))
            {
                ProhibitDtd = true,
                XmlResolver = new XmlSecureResolver(new XmlUrlResolver(), _permissions)
            };

            return fdtReader;
        }

        /// <summary>
        /// validates the xml string and returns a ready document
        /// </summary>
        /// <param name="xmlData">xml string</param>
        /// <param name="manager"></param>
        /// <returns></returns>
        public XmlDocument ValidateXmlDataDocument(string xmlData, out XmlNamespaceManager manager)
        {
            // When validation runs, manager is assigned here and then overwritten below, so the
            // caller always gets a manager tied to the returned document's name table.
            if (_bValidateSchemaAvailable)
            {
                XmlTextReader textReader;
                LoadData(xmlData, out textReader, out manager);
            }

            var document = new XmlDocument();
            manager = new XmlNamespaceManager(document.NameTable);
            document.Load(new XmlTextReader(new StringReader(xmlData))
            {
                ProhibitDtd = true,
                XmlResolver = new XmlSecureResolver(new XmlUrlResolver(), _permissions)
            });

            return document;
        }

        /// <summary>
        /// Adds xml schema documents to the FdtValidator
        /// </summary>
        /// <param name="fileName">
        /// Path and file name of the schema document
        /// Example: d:\temp\Whatever For The Example.XDR
        /// </param>
        /// <returns>
        /// true, if schema document was loaded successfully
        /// false, otherwise (in general when file does not exist, name space must be derived from file name)
        /// </returns>
        public bool AddSchema(string fileName)
        {
            // Returns false for a missing file but never checks for duplicates; adding the same
            // file twice registers its namespace twice in both collections.
            var fileInfo = new FileInfo(fileName);

            if (!fileInfo.Exists)
            {
                return false;
            }

            // The namespace key is the prefix plus the bare file name, so two files with the same
            // name in different subfolders map to the same namespace.
            var namespaceURI = FdtValidationNamespacePrefix + fileInfo.Name;
            _xsdSchemaCollection.add(namespaceURI, fileInfo.FullName);
            _xsdSchemas.Add(namespaceURI, fileInfo.FullName);

            return true;
        }
        #endregion

        #region private

        /// <summary>
        /// Load xml data and validates it
        /// </summary>
        /// <exception cref="XmlException">throws a XmlException when the xml file does not conform to the validation schemas</exception>
        private XmlDocument LoadData(string xmlData, out XmlTextReader textReader, out XmlNamespaceManager manager)
        {
            //sometimes an error can happen while loading the schemas xsd. remember the current path to restore on exit
            var retrialDirectory = Directory.GetCurrentDirectory();

            //retrieve xml document from xml string
            try
            {
                //do a first validation with msxml libraries. Microsoft.net xml validation 
                //is known not to validate some documents, so additional validation must be performed here
                var schemaCheckDoc = CreateXMLDOMDocument();
                // MSXML validates the raw, unedited string; only the .NET pass further down sees
                // the text after the replacements.
                schemaCheckDoc.loadXML(xmlData);
                if (schemaCheckDoc.parseError.errorCode != 0)
                {
                    throw new XmlException(RuntimeFrameResources.ExceptionXmlValidationError);
                }

                //This is all VCR Dependent!!!!! 
                // remove white space crap VCR inserts
                xmlData = xmlData.Replace("\" />", "\"/>");

                // remove referenced schemas
                xmlData = xmlData.Replace("<Schema name = \"Fdt\"><ModelRef name = \"Generic.XDR\" /></Schema>", string.Empty);

                // more
                xmlData = xmlData.Replace(">\t</CatalogueDevices>", string.Empty);

                // change crazy tabs into white space
                while (xmlData.IndexOf("\t", StringComparison.Ordinal) > 0)
                {
                    // Replace already removes every tab in one call, so this loop runs at most
                    // once. IndexOf > 0 skips the loop when the only tab is at index 0.
                    xmlData = xmlData.Replace("\t", " ");
                }
                // end VCR work arounds

                var documentReader = new StringReader(xmlData);

                textReader = new XmlTextReader(documentReader)
                {
                    ProhibitDtd = true,
                    XmlResolver = new XmlSecureResolver(new XmlUrlResolver(), _permissions)
                };

                // XmlValidatingReader with XDR is the only System.Xml path that handles XDR
                // schemas; XmlReaderSettings does not support XDR.
                var reader = new XmlValidatingReader(textReader)
                {
                    ValidationType = ValidationType.XDR
                };

                try
                {
                    reader.Schemas.Add(_xsdSchemas);

                    var document = new XmlDocument();
                    manager = new XmlNamespaceManager(document.NameTable);
                    document.Load(reader);

                    return document;
                }
                finally
                {
                    ((IDisposable)reader).Dispose();
                }
            }
            catch (FileNotFoundException)
            {
                //try again
                Directory.SetCurrentDirectory(_schemasPath);
                // Retry after a FileNotFoundException: the current directory is switched to the
                // schema folder so relative schema references can resolve. The finally block below
                // restores it.
                textReader = new XmlTextReader(new StringReader(xmlData))
                {
                    ProhibitDtd = true,
                    XmlResolver = new XmlSecureResolver(new XmlUrlResolver(), _permissions)
                };

                var reader = new XmlValidatingReader(textReader)
                {
                    ValidationType = ValidationType.XDR
                };

                try
                {
                    reader.Schemas.Add(_xsdSchemas);

                    var document = new XmlDocument();
                    manager = new XmlNamespaceManager(document.NameTable);
                    document.Load(reader);

                    return document;
                }
                finally
                {
                    ((IDisposable)reader).Dispose();
                }
            }
            catch (Exception ex)
            {
                // Every other failure, including the XmlException from the MSXML check, is wrapped
                // in a plain Exception, so callers cannot catch XmlException as the doc comment
                // suggests.
                throw new Exception(RuntimeFrameResources.ExceptionXmlValidationError, ex);
            }
            finally
            {
                //restore current directory if neccessary
                if (!Directory.GetCurrentDirectory().Equals(retrialDirectory))
                {
                    // The current directory is process-wide, so another thread can see the
                    // switched directory while the retry runs.
                    Directory.SetCurrentDirectory(retrialDirectory);
                }
            }
        }

        /// <summary>
        /// add all schemas to the validator
        /// </summary>
        /// <param name="path">path to the schema folder</param>
        private void AddSchemas(string path)
        {
            // Errors from a single schema are swallowed so that one bad file does not stop the
            // others from loading.
            foreach (var file in Directory.GetFiles(path, "*.xdr"))
            {
                try
                {
                    AddSchema(file);
                }
                catch {}
            }

            foreach (var directory in Directory.GetDirectories(path))
            {
                //recurse into subfolders
                AddSchemas(directory);
            }
        }

        /// <summary>
        /// creates a valid MSXML Document
        /// </summary>
        /// <returns></returns>
        private IXMLDOMDocument2 CreateXMLDOMDocument()
        {
            var doc = (IXMLDOMDocument2)_factory.CreateInstance("DomDocument60.DOMDocument");
            // validateOnParse makes loadXML check the document against the schema cache assigned
            // below; resolveExternals false stops MSXML from loading external references.
            doc.validateOnParse = true;
            doc.async = false;
            doc.schemas = _xsdSchemaCollection;
            doc.resolveExternals = false;

            return doc;
        }

        /// <summary>
        /// creates a valid  MSXML Schemas Collection
        /// </summary>
        /// <returns></returns>
        private IXMLDOMSchemaCollection CreateXMLDOMSchemaCollection()
        {
            return (IXMLDOMSchemaCollection)_factory.CreateInstance("DomDocument60.XMLSchemaCache");
        }
       #endregion

    }
}
