/*
 * Base for deserializers that read FDT 1.x XML held as strings, one element at a time. Each helper
 * re-parses its input with XElement.Parse and returns child elements serialized back to strings,
 * so a subclass walks the tree by passing those strings to the next helper. Child elements are
 * looked up in the namespace held in SchemaInfo.Schema. Attribute readers convert text with the
 * invariant culture and throw Fdt12DeserializerException when a required attribute is absent.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Deserialization.Exceptions;
using MelmeNix.Runtime.Resources;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.SchemaInfo;
using System.Xml.Linq;

namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Deserialization
{
    internal abstract class DeserializerSchemaBase<TSchemaInfo> : SchemaBase<TSchemaInfo>
        where TSchemaInfo : SchemaInfoBase, new()
    {
        internal abstract void ParseFdtElement<TDataType>(string element, TDataType input);
        /// <summary>
        /// Returns only the first direct child with this local name in the schema namespace, as XML
        /// text, or null if there is none. Unlike GetElements it does not guard against null or
        /// empty input, which XElement.Parse rejects.
        /// </summary>
        internal static string GetElement(string element, string name)
        {
            string resultElement = null;
            
            XElement parentXelement = XElement.Parse(element);
            XElement xelement = parentXelement.Element(XName.Get(name, SchemaInfo.Schema));

            if (xelement != null)
            {
                resultElement = xelement.ToString();
            }
                        
            return resultElement;
        }

        /// <summary>
        /// Returns every direct child with this name, in document order. Null or empty input gives
        /// an empty array, so callers can loop without checks.
        /// </summary>
        internal static string[] GetElements(string element, string name)
        {
            if (string.IsNullOrEmpty(element))
            {
                return new string[0];
            }

            XElement parentXelement = XElement.Parse(element);
            IEnumerable<XElement> xelements = parentXelement.Elements(XName.Get(name,
                SchemaInfo.Schema));

            List<string> resultList = new List<string>();

            foreach (XElement xelement in xelements)
            {
                resultList.Add(xelement.ToString());
            }

            return resultList.ToArray();
        }

        /// <summary>
        /// Enum types are parsed by name or number, ignoring case; other structs go through
        /// Convert.ChangeType. An attribute that is present but empty and fails to convert yields
        /// null even when required is true, while a non-empty bad value rethrows. Example:
        /// enabled="1" read as int gives 1, and enabled="" gives null.
        /// </summary>
        protected static TStruct? GetAttribute<TStruct>(string element, string name, bool required)
           where TStruct : struct
        {
            TStruct? attribute = null;
            var xmlAttribute = GetXmlAttribute(element, name);
            if (xmlAttribute != null)
            {
                Type type = typeof(TStruct);
                if (type.IsEnum)
                {
                    attribute = (TStruct)Enum.Parse(typeof(TStruct), xmlAttribute.Value, true);
                }
                else
                {
                    try
                    {
                        attribute = (TStruct)Convert.ChangeType(xmlAttribute.Value, typeof(TStruct),
                                CultureInfo.InvariantCulture);
                    }
                    catch (FormatException)
                    {
                        if (!string.IsNullOrEmpty(xmlAttribute.Value))
                        {
                            throw;
                        }
                    }
                }
            }
            else if (required)
            {
                throw new Fdt12DeserializerException(RuntimeFrameResources.Fdt1DeserializerExceptionRequiredAttributeIsMissing);
            }
            return attribute;
        }

        /// <summary>
        /// Used with string, where the conversion returns the attribute text unchanged. A missing
        /// optional attribute gives null, and a present but empty one gives an empty string.
        /// </summary>
        protected static TClass GetAttributeToClass<TClass>(string element, string name, bool required)
            where TClass : class
        {
            TClass attribute = null;
            var xmlAttribute = GetXmlAttribute(element, name);
            if (xmlAttribute != null)
            {
                attribute = (TClass)Convert.ChangeType(xmlAttribute.Value, typeof(TClass),
                                CultureInfo.InvariantCulture);
            }
            else if (required)
            {
                throw new Fdt12DeserializerException(RuntimeFrameResources.Fdt1DeserializerExceptionRequiredAttributeIsMissing);
            }
            return attribute;
        }

        /// <summary>
        /// A null element yields null, so a required attribute then counts as missing.
        /// </summary>
        private static XAttribute GetXmlAttribute(string element, string name)
        {
            XAttribute xmlAttribute = null;

            if (element == null)
            {
                return null;
            }

            // Unprefixed XML attributes are in no namespace, so the plain local name is looked up.
            if (!name.Contains(":"))
            {
                var xml = XElement.Parse(element);
                return xml.Attribute(XName.Get(name));
            }

            string[] strings = name.Split(':');
            // Only the part after the colon is used, so "fdt:name" becomes name in the data-type
            // namespace (the one of the FDT data types schema info the element schemas reference).
            XName xname = XName.Get(strings[1], SchemaBase<FdtDataTypesSchemaInfo>.SchemaInfo.Schema);
            xmlAttribute = XElement.Parse(element).Attribute(xname);
            return xmlAttribute;
        }
    }
}
