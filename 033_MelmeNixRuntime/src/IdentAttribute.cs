using System;
using System.Linq;
using System.Text.RegularExpressions;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// One identification attribute of a device (manufacturer id, device type id, revision, ...) as held in the
    /// catalog or found by a scan. Catalog attributes are matched against found ones.
    /// </summary>
    [Serializable]
    public abstract class IdentAttribute
    {
        /// <summary>Filter on the catalog's SupportedDataSetFormats table by data set format id ({0}).</summary>
        public const string FormatIDentPropertyFilter = "FormatID = '{0}'";

        /// <summary>Filter on a protocol id column: the id goes between this and <see cref="ProtocolIDentPropertyFilter2"/>.</summary>
        public const string ProtocolIDentPropertyFilter = "ProtocolID = '";

        /// <summary>The end of the protocol id filter.</summary>
        public const string ProtocolIDentPropertyFilter2 = "'";

        /// <summary>Filter for both HART protocols ({0}: HART basic, {1}: HART FSK).</summary>
        public const string ProtocolIDentPropertyFilterForHartBasicAndFsk = "ProtocolID = '{0}' OR ProtocolID = '{1}'";

        protected IdentAttribute(string name, string value)
        {
            Name = name ?? string.Empty;
            Value = value ?? string.Empty;
        }

        public string Name { get; protected set; }

        public virtual string Value { get; set; }

        /// <summary>
        /// True when the other attribute's value fits this one. Values are compared without regard to case and
        /// surrounding blanks.
        /// </summary>
        public virtual bool Match(IdentAttribute other)
        {
            if (other == null)
            {
                return false;
            }

            return string.Equals((Value ?? string.Empty).Trim(), (other.Value ?? string.Empty).Trim(), StringComparison.OrdinalIgnoreCase);
        }

        public override string ToString()
        {
            return Name + "=" + Value;
        }
    }

    /// <summary>An attribute with a plain value.</summary>
    [Serializable]
    public class SimpleIdentAttribute : IdentAttribute
    {
        public SimpleIdentAttribute(string name, string value)
            : base(name, value)
        {
        }
    }

    /// <summary>An attribute whose value is given as regular expressions; it matches a value that any of them fits.</summary>
    [Serializable]
    public class RegExpIdentAttribute : IdentAttribute
    {
        private readonly string[] patterns;

        public RegExpIdentAttribute(string[] patterns)
            : base(string.Empty, string.Join("|", patterns ?? new string[0]))
        {
            this.patterns = patterns ?? new string[0];
        }

        /// <summary>
        /// The patterns are the texts of the RegularExpression children of the element at the given path of an FDT 1.2
        /// device identification document.
        /// </summary>
        public RegExpIdentAttribute(string elementPath, string identificationXml)
            : this(ReadPatterns(elementPath, identificationXml))
        {
        }

        private static string[] ReadPatterns(string elementPath, string identificationXml)
        {
            var document = new System.Xml.XmlDocument();
            document.LoadXml(identificationXml);
            var patterns = new System.Collections.Generic.List<string>();
            foreach (System.Xml.XmlNode node in document.SelectNodes(elementPath + "/*[local-name()='RegularExpression']"))
            {
                patterns.Add(node.InnerText);
            }

            return patterns.ToArray();
        }

        public string[] Patterns
        {
            get { return (string[])patterns.Clone(); }
        }

        public override bool Match(IdentAttribute other)
        {
            if (other == null)
            {
                return false;
            }

            string value = other.Value ?? string.Empty;
            return patterns.Any(p => Regex.IsMatch(value, p, RegexOptions.IgnoreCase));
        }
    }

    /// <summary>A protocol specific attribute (name, value and its description).</summary>
    [Serializable]
    public class CustomIdentValue : IdentAttribute, ICustomIdentValue
    {
        public CustomIdentValue(string attribute, string value, string description)
            : base(attribute, value)
        {
            Description = description;
        }

        public string Attribute
        {
            get { return Name; }
            set { Name = value ?? string.Empty; }
        }

        public string Description { get; set; }

        /// <summary>Patterns that the value may also be given as; used instead of the value when set.</summary>
        public RegExpIdentAttribute RegexAttributes { get; set; }

        public override bool Match(IdentAttribute other)
        {
            var otherCustom = other as CustomIdentValue;
            if (otherCustom != null && !string.Equals(Name, otherCustom.Name, StringComparison.OrdinalIgnoreCase))
            {
                return false;
            }

            if (RegexAttributes != null)
            {
                return RegexAttributes.Match(other);
            }

            if (otherCustom != null && otherCustom.RegexAttributes != null)
            {
                return otherCustom.RegexAttributes.Match(this);
            }

            return base.Match(other);
        }
    }

    /// <summary>The names of the attributes every device identification has.</summary>
    public static class WellKnownIdentAttributeNames
    {
        public const string BusProtocol = "BusProtocol";
        public const string BusProtocolVersion = "BusProtocolVersion";
        public const string DeviceTypeId = "DeviceTypeId";
        public const string HardwareRevision = "HardwareRevision";
        public const string ManufacturerId = "ManufacturerId";
        public const string ProtocolId = "ProtocolId";
        public const string ProtocolIdentificationProfile = "ProtocolIdentificationProfile";
        public const string SoftwareRevision = "SoftwareRevision";
        public const string SupportLevel = "SupportLevel";
    }
}
