using System;
using System.Xml.Serialization;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Interface representing structure CustomIdentValue.
    /// </summary>
    public interface ICustomIdentValue
    {
        /// <summary>
        /// Attribute name.
        /// </summary>

        string Attribute { get; set; }
        /// <summary>
        /// Attribute description.
        /// </summary>
        string Description { get; set; }
        /// <summary>
        /// Attribute value.
        /// </summary>
        string Value { get; set; }
    }

}
