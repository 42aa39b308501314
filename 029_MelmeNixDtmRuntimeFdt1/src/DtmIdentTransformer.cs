/*
 * Transforms device identification XML into display text with an XSLT stylesheet.
 * TransformAccordingFdt121 looks for a stylesheet file in a per-device-type folder.
 * TransformAccordingFdt12 gets its stylesheet from GetTransformationReader, which tries an
 * embedded resource first and then a file. Both methods parse the source into an XmlDocument,
 * transform it with XslTransform into an invariant-culture StringWriter, and rethrow failures as
 * RuntimeFrameException, imported here under the alias ElveLinException, keeping the original
 * exception as the cause.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    using System;
    using System.Globalization;
    using System.IO;
    using System.Net;
    using System.Reflection;
    using System.Security;
    using System.Security.Permissions;
    using System.Xml;
    using System.Xml.Xsl;
    using MelmeNix.DtmRuntime.Fdt1.Project;
    using MelmeNix.DtmRuntime.Fdt1.Resources;
    using MelmeNix.Runtime.Exceptions;
    using ElveLinException = MelmeNix.Runtime.Exceptions.RuntimeFrameException;

    internal sealed class DtmIdentTransformer : BaseAspectsFdt1
    {
        #region CONSTRUCTORS

        internal DtmIdentTransformer(Runtime.IBaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        #endregion


        #region INTERNAL METHODS


        internal string TransformAccordingFdt121(string displayIdent, string deviceType, string directory)
        {
            // The stylesheets for a device type live in a subfolder named after it; for example,
            // directory "xsl" and deviceType "Foo" give "xsl\Foo".
            var dir = Path.Combine(directory, deviceType);

            if (!Directory.Exists(dir))
            {
                throw new DirectoryNotFoundException(string.Format(CultureInfo.InvariantCulture, ScanManagerResources.Transformer07, directory, deviceType));
            }

            // The exact name DisplayIdent_121.xslt takes priority over any other DisplayIdent
            // stylesheet.
            string[] transformFile = Directory.GetFiles(dir, "DisplayIdent_121.xslt");

            if (transformFile.Length == 0 || transformFile[0] == null)
            {
                // Fallback: any DisplayIdent_ stylesheet is accepted. If the folder holds only
                // DisplayIdent_120.xslt, that file is used; if it holds none, the method throws.
                transformFile = Directory.GetFiles(dir, "DisplayIdent_*.xslt");

                if (transformFile.Length == 0 || transformFile[0] == null)
                {
                    string exceptionMsg = string.Format(CultureInfo.InvariantCulture,
                                                        ScanManagerResources.Transformer01, directory, deviceType);

                    throw new ElveLinException(this, exceptionMsg);
                }
            }

            // This in practice catches the fallback case. For example, DisplayIdent_100.xslt and
            // DisplayIdent_110.xslt together are rejected instead of one being picked.
            if (transformFile.Length > 1)
            {
                string exceptionMsg = string.Format(CultureInfo.InvariantCulture, ScanManagerResources.ElveLinExceptionCannotTransformFdt121IdentificationDocument, directory, deviceType);
                throw new ElveLinException(this, exceptionMsg);
            }

            var sourceDoc = new XmlDocument();

            try
            {
                // A parse failure is reported with the Transformer05 text plus the parser's
                // message.
                sourceDoc.LoadXml(displayIdent);
            }
            catch (Exception ex)
            {
                string message = ScanManagerResources.Transformer05 + ": " + ex.Message;
                throw ElveLinException.GetCausalException(this, message, ex);
            }

            try
            {
                using (var sw = new StringWriter(CultureInfo.InvariantCulture))
                {
                    var xslFile = new XslTransform();
                    // The stylesheet is loaded straight from the file path that was found.
                    xslFile.Load(transformFile[0]);
                    xslFile.Transform(sourceDoc.CreateNavigator(), null, sw, null);

                    return sw.ToString();
                }
            }
            catch (Exception ex)
            {
                // Errors from loading the stylesheet and from the transform itself both end up
                // here, with the Transformer02 prefix.
                string message = ScanManagerResources.Transformer02 + ": " + ex.Message;
                throw ElveLinException.GetCausalException(this, message, ex);
            }
        }

        /// <summary>
        /// Every failure in this method is rethrown with the Transformer03 text, including a
        /// missing stylesheet reported by GetTransformationReader and a malformed source document.
        /// </summary>
        internal string TransformAccordingFdt12(string xmlDeviceIdentString, string commDTMDir)
        {
            try
            {
                // Load Source
                var sourceDoc = new XmlDocument();
                sourceDoc.LoadXml(xmlDeviceIdentString);

                // Get reader and Load Transformation
                XmlReader transformReader = this.GetTransformationReader(commDTMDir);
                var xslFile = new XslTransform();

                try
                {
                    xslFile.Load(transformReader);
                }
                finally
                {
                    // The reader is closed as soon as loading ends, whether or not Load succeeded.
                    transformReader.Close();
                }

                // Transform
                using (var sw = new StringWriter(CultureInfo.InvariantCulture))
                {
                    xslFile.Transform(sourceDoc.CreateNavigator(), null, sw, null);
                    return sw.ToString();
                }
            }
            catch (Exception ex)
            {
                throw ElveLinException.GetCausalException(this, ScanManagerResources.Transformer03, ex);
            }
        }

        #endregion

        #region PRIVATE METHODS

        /// <summary>
        /// commDTMDir is used twice: first as part of a manifest resource name, then as a file
        /// path. For example, "Foo.xslt" first tries the resource "HelperApplications.Foo.xslt",
        /// and then a file "Foo.xslt".
        /// </summary>
        private XmlReader GetTransformationReader(string commDTMDir)
        {
            // First, try to find resource in general resources
            string transformFile = "HelperApplications." + commDTMDir;
            Stream resourceStream = (typeof(DtmIdentTransformer).Assembly).GetManifestResourceStream(transformFile);

            // Second, try to find in profile specific resources
            if (!string.IsNullOrEmpty(commDTMDir))
            {
                // The file fallback is tried only for a non-empty name, and only when the resource
                // is missing or has zero length.
                if (resourceStream == null || resourceStream.Length == 0)
                {
                    if (File.Exists(commDTMDir))
                    {
                        resourceStream = new FileStream(commDTMDir, FileMode.Open, FileAccess.Read);
                    }
                }
            }

            // Neither source gave usable content, so the caller cannot transform and gets an
            // exception.
            if (resourceStream == null || resourceStream.Length == 0)
            {
                throw new ElveLinException(this, ScanManagerResources.Transformer04);
            }

            var ps = new PermissionSet(PermissionState.None);
            ps.AddPermission(new WebPermission(PermissionState.None));

            var xsr = new XmlSecureResolver(new XmlUrlResolver(), ps);
            // The same resolver and DTD restrictions as for documentation stylesheets apply to
            // this reader.
            return new XmlTextReader(resourceStream) { ProhibitDtd = true, XmlResolver = xsr };
        }

        #endregion
    }
}
