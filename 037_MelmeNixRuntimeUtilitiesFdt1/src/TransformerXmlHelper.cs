using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;

namespace MelmeNix.Runtime.Utilities.Fdt1
{
    /// <summary>
    /// DTM namespace qualifier replacements
    /// </summary>
    public class TransformerXmlHelper
    {
        /// <summary>
        /// Each entry gives the exact casing this code writes back; a match in any casing is
        /// rewritten to the spelling listed here.
        /// </summary>
        private static readonly List<string> treeConstraints = new List<string>
        {
            // eq check
            "NE",
            "EQ",
            // pixel or % formatted
            "userInterfacePixelHeight",
            "logicLabelPixelWidth",
            "logicLabelPixelXPosition",
            "dataEntryPixelWidth",
            "userInterfacePixelWidth",
            "logicLabelPixelHeight",
            "userInterfacePercentWidth",
            "logicLabelPercentWidth",
            "dataEntryPercentWidth",
            "userInterfacePercentHeight",
            "logicLabelPercentHeight",
            "dataEntryPercentHeight",
            "userInterfacePercentXPosition"
        };

        /// <summary>
        /// Transforms the xml string before SAX parsing gets active.
        /// </summary>
        /// <param name="xml">The document to transform.</param>
        /// <returns>The transformed doucment.</returns>
        public static string ProcessXml(string xml)
        {
            // The XML is reformatted first and the casing is fixed afterwards, so the casing pass
            // works on the reformatted text.
            xml = FilterNamespaceUri(xml);
            xml = FixTreeConstraintConstants(xml);

            return xml;
        }

        /// <summary>
        /// fixes the casing of the tree constraint constants in the xml
        /// </summary>
        /// <param name="xml">Xml Dtm to be fixed</param>
        /// <returns>Fixed Dtm</returns>
        private static string FixTreeConstraintConstants(string xml)
        {
            // The match is a substring search over the whole document that rewrites whole words
            // only: a listed word inside a longer name or text (e.g. "eq" in "Request") stays.
            StringBuilder sb = new StringBuilder(xml);

            foreach (string constraintWord in treeConstraints)
            {
                int currentPos = 0;
                do
                {
                    // The search starts again from a fresh copy of the builder on every pass; this
                    // works because the replacement has the same length, which keeps all positions
                    // valid.
                    currentPos = sb.ToString().IndexOf(constraintWord, currentPos, System.StringComparison.InvariantCultureIgnoreCase);
                    if (currentPos >= 0)
                    {
                        int end = currentPos + constraintWord.Length;
                        if ((currentPos == 0 || !char.IsLetterOrDigit(sb[currentPos - 1])) && (end == sb.Length || !char.IsLetterOrDigit(sb[end])))
                        {
                            sb.Remove(currentPos, constraintWord.Length);
                            sb.Insert(currentPos, constraintWord);
                        }

                        currentPos += constraintWord.Length;
                    }
                }
                while (currentPos >= 0 && currentPos < xml.Length);
            }

            return sb.ToString();
        }

        /// <summary>
        /// rewrites the xml through XmlReader and XmlWriter, dropping comments and whitespace.
        /// </summary>
        /// <param name="xml">Xml Dtm to be fixed</param>
        /// <returns>the rewritten xml, or the given xml if it could not be read.</returns>
        private static string FilterNamespaceUri(string xml)
        {
            // use reader to filter:
            string newXml;

            // Comments and insignificant whitespace are left out of the output.
            XmlReaderSettings readerSettings = new XmlReaderSettings()
            {
                IgnoreComments = true,
                IgnoreWhitespace = true
            };

            // alloc resources:
            XmlReader reader = XmlReader.Create(new StringReader(xml), readerSettings);
            StringBuilder sb = new StringBuilder();
            StringWriter sw = new StringWriter(sb);
            XmlWriterSettings settings = new XmlWriterSettings()
            {
                Encoding = Encoding.UTF8,
                Indent = true,
                OmitXmlDeclaration = true // intentially !
            };

            XmlWriter writer = XmlWriter.Create(sw, settings);

            try
            {
                // use reader and do some processing on each element / attribute / whatever
                reader.MoveToContent();
                writer.WriteRaw("<?xml version=\"1.0\" encoding=\"utf-8\" standalone=\"no\"?>\r\n");

                while (!reader.EOF)
                {
                    // let the writer produce the filtered output:
                    writer.WriteNode(reader, false);
                }

                reader.Close();
                writer.Close();
                newXml = sb.ToString();
            }
            catch
            {
                // Any read or write failure returns the input unchanged, so the casing pass still
                // runs on the unformatted text.
                newXml = xml;
            }
            finally
            {
                // Disposing after Close is harmless, and this also releases both objects on the
                // failure path.
                reader.Dispose();
                writer.Dispose();
            }

            return newXml;
        }
    }
}
