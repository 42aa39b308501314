/*
 * Copies XDD and XSD schema files from a source folder into an installation directory tree. An
 * existing file of the same name is overwritten only when the source carries a higher version.
 * ReinstallSchemas decides where files go: the named target subdirectory receives new and newer
 * files, while the installation root (XDD only) and every other subdirectory only have existing
 * files upgraded. SetSchemaDirectory does the copying for each directory, SchemaNewerThanPresent
 * compares versions read by GetVersion from the XML content, and each copied XDD file is
 * registered with the validator.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Collections;
using System.Globalization;

using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.DtmRuntime.Fdt1.Utilities;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1.Registration
{
    internal class DtmSchemaInstaller : BaseAspectsFdt1, IDtmSchemaInstaller
    {
        #region Constructors

        internal DtmSchemaInstaller(IBaseAspects aspects, string installationDirectory)
            : base(aspects)
        {
            this._installationDirectory = installationDirectory;
        }
        #endregion


        #region Attributes

        private readonly string _installationDirectory;

        #endregion


        #region IDtmSchemaInstaller members

        /// <summary>
        /// Returns false, after logging a warning, when the source folder is missing or the target
        /// folder cannot be created, and true otherwise. Only files directly in the source folder
        /// are taken. With recurse, each source subdirectory is installed into a target
        /// subdirectory of the same name, and the results of those nested calls are ignored.
        /// </summary>
        public bool ReinstallSchemas(string schemaDirectoryName, string sourceDirectoryPath, bool recurse)
        {
            string xdd100Filter = "*." + DtmCatalogConstantsFdt1.XddSchemaExtension10;
            string xsd100Filter = "*." + DtmCatalogConstantsFdt1.XsdSchemaExtension;

            if (!(Directory.Exists(sourceDirectoryPath)))
            {
                string message = string.Format(
                    CultureInfo.InvariantCulture,
                    DtmCatalogResources.LogWarningCanNotFindSourceSchemaDirectory,
                    sourceDirectoryPath);

                LogEvent(LogEventTypeEnum.Warning, message);
                return false;
            }

            DirectoryInfo sourceDirectory = new DirectoryInfo(sourceDirectoryPath);
            FileInfo[] sourceXdd100File = sourceDirectory.GetFiles(xdd100Filter);
            FileInfo[] sourceXsd100File = sourceDirectory.GetFiles(xsd100Filter);

            string destDirPath = Path.Combine(_installationDirectory, schemaDirectoryName);


            DirectoryInfo destinationDirectory;

            if (Directory.Exists(destDirPath))
            {
                destinationDirectory = new DirectoryInfo(destDirPath);
            }
            else
            {
                try
                {
                    destinationDirectory = Directory.CreateDirectory(destDirPath);
                }
                catch (Exception e)
                {
                    string message = string.Format(
                        CultureInfo.InvariantCulture,
                        DtmCatalogResources.LogWarningCanNotDeleteSchemaDirectory,
                        destDirPath, e);

                    LogEvent(Runtime.LogEventTypeEnum.Warning, message);
                    return false;
                }
            }

            // ensure at least 1 in the destination
            SetSchemaDirectory(sourceXdd100File, destinationDirectory, xdd100Filter, true);
            // Only the target folder is processed with adding set to true, so only it gains files
            // it lacked.
            SetSchemaDirectory(sourceXsd100File, destinationDirectory, xsd100Filter, true);

            DirectoryInfo systemDirectory = new DirectoryInfo(_installationDirectory);

            // In the installation root only XDD files are upgraded, and XSD files there are left
            // untouched.
            SetSchemaDirectory(sourceXdd100File, systemDirectory, xdd100Filter, false);

            foreach (DirectoryInfo currentSubDir in systemDirectory.GetDirectories())
            {
                // The target folder, already handled above, is skipped by a plain string
                // comparison against the combined path.
                if (currentSubDir.FullName != destDirPath)
                {
                    SetSchemaDirectory(sourceXdd100File, currentSubDir, xdd100Filter, false);
                    SetSchemaDirectory(sourceXsd100File, currentSubDir, xsd100Filter, false);
                }
            }

            if (recurse)
            {
                foreach (DirectoryInfo currentSubDir in sourceDirectory.GetDirectories())
                {
                    string currentSubDirPath = Path.Combine(sourceDirectoryPath, currentSubDir.Name);
                    ReinstallSchemas(currentSubDir.Name, currentSubDirPath, true);
                }
            }

            return true;
        }
        #endregion


        #region Private Members


        #region Methods


        /// <summary>
        /// Loads the whole file as XML and picks the version by extension. For XSD it reads the
        /// assert value under the first alternative whose fdtFeature matches XsdSchemaFeature.
        /// Returns null for a null file, an unknown extension or a missing node, while load errors
        /// propagate to the caller.
        /// </summary>
        private static string GetVersion(FileInfo fileInfo)
        {
            if (fileInfo == null)
            {
                return null;
            }

            XmlDocument xmlDocument = new XmlDocument();
            // With no resolver, external DTDs and entities referenced by the file are not fetched.
            xmlDocument.XmlResolver = null;
            using (StreamReader reader = fileInfo.OpenText())
            {
                xmlDocument.Load(reader);
            }

            // Determine file type
            switch (fileInfo.Extension.TrimStart('.').ToLower(CultureInfo.InvariantCulture))
            {
                case DtmCatalogConstantsFdt1.XddSchemaExtension10:
                    {
                        XmlNamespaceManager ns = new XmlNamespaceManager(xmlDocument.NameTable);
                        ns.AddNamespace("d", "http://www.fdtgroup.org/XDD/2009/Device_DD_1");
                        ns.AddNamespace("ns0", "urn:fdt:DDV:2009:ddvSchema");

                        // The version is the value of the first element in the ddvSchema
                        // namespace whose name attribute is "schemaName".
                        XmlNodeList attribList = xmlDocument.SelectNodes(@"d:XDD/ns0:*", ns);
                        if ((attribList == null) || (attribList.Count == 0))
                        {
                            return null;
                        }

                        foreach (XmlNode attribute in attribList)
                        {
                            XmlAttribute nsAttribute = (XmlAttribute)attribute.Attributes.GetNamedItem("name");
                            if ((nsAttribute != null) && (nsAttribute.Value == "schemaName"))
                            {
                                XmlAttribute xsdAttribute = (XmlAttribute)attribute.Attributes.GetNamedItem("value");
                                return (xsdAttribute != null) ? xsdAttribute.Value : null;
                            }
                        }
                    }
                    break;

                case DtmCatalogConstantsFdt1.XsdSchemaExtension:
                    {
                        string defaultNamespace = DtmCatalogConstantsFdt1.XsdSchemaDefaultNamespace;
                        // The default namespace comes from the xmlns attribute of a top-level
                        // xs:schema element, falling back to XsdSchemaDefaultNamespace. It is
                        // bound to the d prefix so that the XPath below matches elements in that
                        // namespace.
                        foreach (XmlNode baseSchemaElement in xmlDocument.ChildNodes)
                        {
                            if (baseSchemaElement.Name == "xs:schema")
                            {
                                foreach (XmlAttribute childAttributes in baseSchemaElement.Attributes)
                                {
                                    if (childAttributes.Name == "xmlns")
                                    {
                                        defaultNamespace = childAttributes.Value;
                                        break;
                                    }
                                }

                                break;
                            }
                        }


                        XmlNamespaceManager ns = new XmlNamespaceManager(xmlDocument.NameTable);
                        ns.AddNamespace("d", defaultNamespace);

                        XmlNodeList nodeArrray = xmlDocument.SelectNodes(@"d:schema/d:element/d:alternative", ns);
                        if ((nodeArrray == null) || (nodeArrray.Count == 0))
                        {
                            return null;
                        }

                        foreach (XmlNode node in nodeArrray)
                        {
                            XmlAttribute attribute = node.Attributes["fdtFeature"];

                            if ((attribute != null) && (attribute.Value == DtmCatalogConstantsFdt1.XsdSchemaFeature))
                            {
                                XmlNode versionNode = node.SelectSingleNode(@"d:assert", ns);
                                if (versionNode == null)
                                {
                                    return null;
                                }

                                XmlAttribute versionAttribute = versionNode.Attributes["value"];
                                return (versionAttribute != null) ? versionAttribute.Value : null;
                            }
                        }
                    }
                    break;
            }

            return null;
        }


        /// <summary>
        /// Any failure, including load or float parse errors, counts as not newer, so the existing
        /// file is kept. A source without a version is never copied over, and a destination without
        /// one is always replaced. Versions compare as invariant-culture floats: destination "1.0"
        /// and source "1.1" give 1.0 &lt; 1.1, so the result is true.
        /// </summary>
        private static bool SchemaNewerThanPresent(FileInfo sourceFileInfo, FileInfo destFileInfo)
        {
            try
            {
                string dstVersion = GetVersion(destFileInfo);
                string sourceVersion = GetVersion(sourceFileInfo);

                if (sourceVersion == null)
                {
                    return false;
                }

                if (dstVersion == null)
                {
                    return true;
                }

                return float.Parse(dstVersion, CultureInfo.InvariantCulture) < float.Parse(sourceVersion, CultureInfo.InvariantCulture);
            }
            catch
            {
                return false;
            }
        }


        private void SetSchemaDirectory(IEnumerable<FileInfo> sourceFileInfoList, DirectoryInfo destinationDirectory, string filter, bool adding)
        {
            // Holds the files already in the directory that match the filter, keyed by name. The
            // Hashtable indexer below returns null for a name that is not present.
            IDictionary destinationFailHash = new Hashtable();
            foreach (FileInfo file in destinationDirectory.GetFiles(filter))
            {
                destinationFailHash.Add(file.Name, file);
            }

            foreach (FileInfo sourceFile in sourceFileInfoList)
            {
                string fileName = sourceFile.Name;
                FileInfo file2 = (FileInfo)destinationFailHash[fileName];
                if (file2 != null)
                {
                    if (SchemaNewerThanPresent(sourceFile, file2))
                    {
                        // Resetting the attributes to Normal clears read-only, which would
                        // otherwise make the overwrite throw.
                        file2.Attributes = FileAttributes.Normal;

                        sourceFile.CopyTo(file2.FullName, true);

                        AddSchemaToValidator(file2.FullName);
                    }

                    destinationFailHash.Remove(fileName);
                }
                else if (adding)
                {
                    string destinationFile = Path.Combine(destinationDirectory.FullName, fileName);

                    // This copy does not overwrite, because the name was absent from the listing
                    // taken at the start.
                    sourceFile.CopyTo(destinationFile);
                    AddSchemaToValidator(destinationFile);
                }
            }
        }

        private void AddSchemaToValidator(string xmlFilePath)
        {
            string extension = xmlFilePath.ToLower(CultureInfo.InvariantCulture);
            // Only files ending with the XDD extension are registered. Errors from resolving the
            // validator or adding the schema are swallowed, so copying continues.
            if (!extension.EndsWith(DtmCatalogConstantsFdt1.XddSchemaExtension10, StringComparison.OrdinalIgnoreCase))
            {
                return;
            }
            try
            {
                this.IocContainer.Resolve<IFdt1Validator>().AddSchema(xmlFilePath);
            }
            catch
            {
            }
        }
        #endregion
    }
    #endregion
}
