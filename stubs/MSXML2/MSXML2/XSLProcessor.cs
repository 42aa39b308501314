// Stand-in for the MSXML 6.0 type library (MSXML2): an XSL processor, handed on to XslCompiledTransform.
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Xml;
using System.Xml.Xsl;

namespace MSXML2
{
    /// <summary>
    /// Compiles the style sheet once, in the constructor. Each call to transform writes the whole
    /// result into a memory buffer first, then copies those bytes to output, which is either a COM
    /// stream or a Stream.
    /// </summary>
    internal class XSLProcessor : IXSLProcessor
    {
        private readonly XslCompiledTransform compiledTransform;

        internal XSLProcessor(XmlNode stylesheet)
        {
            compiledTransform = new XslCompiledTransform();
            compiledTransform.Load(stylesheet);
        }

        public object input { get; set; }

        public object output { get; set; }

        public bool transform()
        {
            // The result is written as UTF-16 without a byte order mark.
            var settings = compiledTransform.OutputSettings.Clone();
            settings.Encoding = new UnicodeEncoding(false, false);
            using (var buffer = new MemoryStream())
            {
                using (var writer = XmlWriter.Create(buffer, settings))
                {
                    compiledTransform.Transform(XMLDOMNode.Unwrap((IXMLDOMNode)input), null, writer);
                }

                byte[] bytes = buffer.ToArray();
                var comStream = output as UCOMIStream;
                if (comStream != null)
                {
                    comStream.Write(bytes, bytes.Length, IntPtr.Zero);
                }
                else
                {
                    ((Stream)output).Write(bytes, 0, bytes.Length);
                }
            }

            return true;
        }
    }
}
