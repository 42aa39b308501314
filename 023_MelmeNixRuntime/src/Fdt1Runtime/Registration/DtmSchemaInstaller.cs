/*
 * Installs DTM schema files (.xml and .xsl) from a source directory into the schema root given at
 * construction. The bus category's subfolder receives both new and newer files, while the root
 * (only for .xml) and every other subfolder only get existing files replaced when the source
 * declares a higher version inside the file. Each replaced or created .xml file is registered with
 * FDTValidator. Source subdirectories can be processed recursively, each installed under its own
 * name as bus category.
 */
namespace MelmeNix.Runtime.Fdt1Runtime.Registration
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Globalization;
    using System.IO;
    using System.Xml;
    using MelmeNix.Runtime.Resources;

    internal class DtmSchemaInstaller : BaseAspects
    {
        private readonly string _fdtXmlSchemaPath;

        protected internal DtmSchemaInstaller(BaseAspects baseAspects, string fdtXmlSchemaPath)
            : base(baseAspects)
        {
            this._fdtXmlSchemaPath = fdtXmlSchemaPath;
        }

        /// <summary>
        /// Returns false only when the source directory is missing or the category folder cannot be
        /// created; a failure inside a recursive call does not change the result.
        /// </summary>
        public bool ReinstallSchemas(string busCategory, string dtmSchemaPath, bool copySubDirectoriesOfSchemaPath)
        {
            string xmlsearchPattern = "*.xml";
            string xslsearchPattern = "*.xsl";

            if (!Directory.Exists(dtmSchemaPath))
            {
                var message = string.Format(
                    CultureInfo.InvariantCulture,
                    DTMCatalogResources.LogWarningCanNotFindSourceSchemaDirectory,
                    dtmSchemaPath);
                this.LogEvent(LogEventTypeEnum.warning, message);
                return false;
            }

            var sourceDir = new DirectoryInfo(dtmSchemaPath);
            // Only files directly in the source directory are read; its subdirectories are handled
            // by the recursion below.
            var sourceXmlFiles = sourceDir.GetFiles(xmlsearchPattern);
            var sourceXslFiles = sourceDir.GetFiles(xslsearchPattern);

            var destDir = Path.Combine(this._fdtXmlSchemaPath, busCategory);
            DirectoryInfo destDirInfo;
            if (Directory.Exists(destDir))
            {
                destDirInfo = new DirectoryInfo(destDir);
            }
            else
            {
                try
                {
                    destDirInfo = Directory.CreateDirectory(destDir);
                }
                catch (Exception exc)
                {
                    var message = string.Format(
                        CultureInfo.InvariantCulture,
                        DTMCatalogResources.LogWarningCanNotDeleteSchemaDirectory,
                        destDir,
                        exc);
                    this.LogEvent(LogEventTypeEnum.warning, message);
                    return false;
                }
            }

            // First update the common schemes in the directory supplied
            this.UpdateFiles(sourceXmlFiles, destDirInfo, xmlsearchPattern, true);
            this.UpdateFiles(sourceXslFiles, destDirInfo, xslsearchPattern, true);

            // Update all other directories
            var fdtXmlPathInfo = new DirectoryInfo(this._fdtXmlSchemaPath);
            // The root itself receives .xml updates only, and never new files.
            this.UpdateFiles(sourceXmlFiles, fdtXmlPathInfo, xmlsearchPattern, false);

            var allDirectoriesToUpdate = fdtXmlPathInfo.GetDirectories();
            foreach (var fdtXmlPathSubfolderInfo in allDirectoriesToUpdate)
            {
                // The category folder was handled above and is skipped; the check compares full
                // path strings.
                if (fdtXmlPathSubfolderInfo.FullName != destDir)
                {
                    this.UpdateFiles(sourceXmlFiles, fdtXmlPathSubfolderInfo, xmlsearchPattern, false);
                    this.UpdateFiles(sourceXslFiles, fdtXmlPathSubfolderInfo, xslsearchPattern, false);
                }
            }

            // Also synchronize subdirectories
            if (copySubDirectoriesOfSchemaPath)
            {
                foreach (var dir in sourceDir.GetDirectories())
                {
                    string subSchemaPath = Path.Combine(dtmSchemaPath, dir.Name);
                    // Each subdirectory name becomes the bus category, e.g. a source subfolder
                    // Bus1 is installed into the schema root's Bus1 folder, whatever busCategory
                    // this call had.
                    this.ReinstallSchemas(dir.Name, subSchemaPath, true);
                }
            }

            return true;
        }

        /// <summary>
        /// Reads the version a schema file declares: for .xml the default of the XDR AttributeType
        /// named schemaVersion, for .xsl the value attribute of a number element once a FileVersion
        /// variable exists. Returns null for a null file, another extension or a missing value;
        /// load errors propagate to the caller.
        /// </summary>
        private static string GetSchemaVersion(FileInfo file)
        {
            if (file == null)
            {
                return null;
            }

            var doc = new XmlDocument();
            // Without a resolver, external DTDs or entities referenced by the file are not
            // fetched.
            doc.XmlResolver = null;
            using (var fileStream = file.OpenText())
            {
                doc.Load(fileStream);
            }

            // Lower-casing lets files such as .XML or .Xsl be read as well.
            var extension = file.Extension.ToLower(CultureInfo.InvariantCulture);
            switch (extension)
            {
                case ".xml":
                    var namespaceManager1 = new XmlNamespaceManager(doc.NameTable);
                    namespaceManager1.AddNamespace("ns", "urn:schemas-microsoft-com:xml-data");
                    namespaceManager1.AddNamespace("dt", "urn:schemas-microsoft-com:datatypes");

                    var nodes = doc.SelectNodes(@"//ns:Schema/ns:AttributeType", namespaceManager1);

                    if (nodes == null || nodes.Count == 0)
                    {
                        return null;
                    }

                    foreach (XmlNode node in nodes)
                    {
                        var attributes = node.Attributes;

                        var nameAtt = (XmlAttribute)attributes.GetNamedItem("name");

                        if (nameAtt != null && nameAtt.Value == "schemaVersion")
                        {
                            var defaultAtt = (XmlAttribute)attributes.GetNamedItem("default");
                            return defaultAtt != null ? defaultAtt.Value : null;
                        }
                    }

                    return null;
                case ".xsl":
                    // The XSLT namespace is the default, replaced by the xmlns:xsl value of a
                    // top-level xsl:transform element when one is present.
                    var xslNames = "http://www.w3.org/1999/XSL/Transform";
                    foreach (XmlNode childNode in doc.ChildNodes)
                    {
                        if (childNode.Name == "xsl:transform")
                        {
                            foreach (XmlAttribute att in childNode.Attributes)
                            {
                                if (att.Name == "xmlns:xsl")
                                {
                                    xslNames = att.Value;
                                    break;
                                }
                            }

                            break;
                        }
                    }

                    var namespaceManager2 = new XmlNamespaceManager(doc.NameTable);
                    namespaceManager2.AddNamespace("ns", xslNames);

                    var variableNodes = doc.SelectNodes("//ns:variable", namespaceManager2);
                    if (variableNodes == null || variableNodes.Count == 0)
                    {
                        return null;
                    }

                    foreach (XmlNode variableNode in variableNodes)
                    {
                        var titleAtt = variableNode.Attributes["name"];
                        if (titleAtt != null && titleAtt.Value == "FileVersion")
                        {
                            // The leading // makes the search document-wide, so the first number
                            // element in the file is used, not necessarily one inside this
                            // variable.
                            var numberNode = variableNode.SelectSingleNode("//ns:number", namespaceManager2);
                            if (numberNode == null)
                            {
                                return null;
                            }

                            var versionAtt = numberNode.Attributes["value"];
                            return versionAtt != null ? versionAtt.Value : null;
                        }
                    }

                    return null;
                default:
                    return null;
            }
        }

        /// <summary>
        /// A source without a readable version is never newer, and any versioned source is newer
        /// than a destination without one; load or parse errors give false, keeping the
        /// destination. Versions compare as floats, so "1.10" parses to 1.1 and is not newer than
        /// "1.9".
        /// </summary>
        private static bool IsNewer(FileInfo newFile, FileInfo oldFile)
        {
            try
            {
                string oldVersion = GetSchemaVersion(oldFile);
                string newVersion = GetSchemaVersion(newFile);

                if (newVersion == null)
                {
                    return false;
                }

                if (oldVersion == null)
                {
                    return true;
                }

                var result =
                    float.Parse(oldVersion, CultureInfo.InvariantCulture) <
                    float.Parse(newVersion, CultureInfo.InvariantCulture);
                return result;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Indexes destination files by name, ignoring case, replaces those with a newer source
        /// version and, only when createFile is set, copies sources that have no match.
        /// </summary>
        private void UpdateFiles(
            IEnumerable<FileInfo> sourceFiles, DirectoryInfo destinationDirectory, string searchPattern, bool createFile)
        {
            IDictionary destInformation = new Hashtable(StringComparer.OrdinalIgnoreCase);
            var destFiles = destinationDirectory.GetFiles(searchPattern);
            foreach (var destfile in destFiles)
            {
                // File names are the keys, compared case-insensitively in this Hashtable.
                destInformation.Add(destfile.Name, destfile);
            }

            foreach (var sourceFile in sourceFiles)
            {
                var fileName = sourceFile.Name;
                var destFile = (FileInfo)destInformation[fileName];
                if (destFile != null)
                {
                    if (IsNewer(sourceFile, destFile))
                    {
                        // Resetting the attributes clears a read-only flag that would make the
                        // overwrite fail.
                        destFile.Attributes = FileAttributes.Normal;
                        sourceFile.CopyTo(destFile.FullName, true);
                        this.AddToValidator(destFile.FullName);
                    }

                    destInformation.Remove(fileName);
                }
                else if (createFile)
                {
                    var fullFileNameDest = Path.Combine(destinationDirectory.FullName, fileName);
                    // No overwrite is requested because no file of that name was found in the
                    // folder.
                    sourceFile.CopyTo(fullFileNameDest);
                    this.AddToValidator(fullFileNameDest);
                }
            }
        }

        /// <summary>
        /// Only paths ending in .xml are registered; validator errors are swallowed so one rejected
        /// schema does not stop the installation.
        /// </summary>
        private void AddToValidator(string filename)
        {
            var ext = filename.ToLower(CultureInfo.InvariantCulture);
            if (!ext.EndsWith(".xml", StringComparison.OrdinalIgnoreCase))
            {
                return;
            }

            try
            {
                this.FDTValidator.AddSchema(filename);
            }
            catch
            {
            }
        }
    }
}
