/*
 * Parses a device identification XML into a list of custom identification values, one per child of
 * any CustomIdentAttributes element, and exposes that list through ICustomIdentAttributes as a
 * read-only collection. All parsing happens in the constructor; later reads only copy or enumerate
 * the list.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// The custom identification attributes of an FDT 1.2 device type: the children of the CustomIdentAttributes
    /// element of its device identification document. A child gives its value in the value attribute, or regular
    /// expressions (RegularExpression children) the value may match.
    /// </summary>
    internal class CustomIdentAttributesFdt1 : ICustomIdentAttributes
    {
        private readonly List<CustomIdentValue> customIdentValues = new List<CustomIdentValue>();

        public CustomIdentAttributesFdt1(string identificationXml, Guid protocolId)
        {
            var document = new XmlDocument();
            // LoadXml throws XmlException on malformed text, so no object is created in that case.
            document.LoadXml(identificationXml);
            foreach (XmlElement element in document.SelectNodes("//*[local-name()='CustomIdentAttributes']/*"))
            {
                // GetAttribute returns an empty string when value or description is missing.
                var value = new CustomIdentValue(element.LocalName, element.GetAttribute("value"), element.GetAttribute("description"));
                var patterns = new List<string>();
                foreach (XmlNode pattern in element.SelectNodes("*[local-name()='RegularExpression']"))
                {
                    patterns.Add(pattern.InnerText);
                }

                // Patterns are kept only when value is empty: an element with value="A" and two
                // RegularExpression children keeps "A" and drops both patterns.
                if (string.IsNullOrEmpty(value.Value) && patterns.Count > 0)
                {
                    value.RegexAttributes = new RegExpIdentAttribute(patterns.ToArray());
                }

                customIdentValues.Add(value);
            }
        }

        public CustomIdentValue[] CustomIdentValues
        {
            // Returns null rather than an empty array when there are no values; otherwise it
            // returns a new array on each call, so changes to that array do not reach the list.
            get { return customIdentValues.Count == 0 ? null : customIdentValues.ToArray(); }
        }

        public bool HasCustomAttributes
        {
            get { return customIdentValues.Count != 0; }
        }

        public int Count
        {
            get { return customIdentValues.Count; }
        }

        public bool IsSynchronized
        {
            get { return false; }
        }

        public object SyncRoot
        {
            get { return null; }
        }

        public void CopyTo(CustomIdentValue[] array, int index)
        {
            customIdentValues.CopyTo(array, index);
        }

        public void CopyTo(Array array, int index)
        {
            // Copies Count items into array starting at index; Array.Copy throws ArgumentException
            // if they do not fit.
            Array.Copy(customIdentValues.ToArray(), 0, array, index, customIdentValues.Count);
        }

        public IEnumerator GetEnumerator()
        {
            return customIdentValues.GetEnumerator();
        }
    }
}
