namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using Fdt;
    using Fdt.Dtm;
    using MelmeNix.Runtime;


    /// <summary>
    /// Implements the interface ICustomIdentAttributes.
    /// </summary>
    internal class CustomIdentAttributesFdt3 : IEnumerable, ICustomIdentAttributes, ICollection
    {
        /// <summary>
        /// CustomIdentValues.
        /// </summary>
        private readonly List<CustomIdentValue> customIdentValues;

        /// <summary>
        /// deviceTypeId.
        /// </summary>
        private readonly Guid deviceTypeId;

        /// <summary>
        /// Initializes a new instance of the <see cref="CustomIdentAttributesFdt3"/> class.
        /// </summary>
        /// <param name="protocolSpecificProperties">
        /// All Custom-Ident attributes which are specified in the Identification service
        /// e.g. "ProtocolVersion" for Profibus.
        /// </param>
        /// <param name="deviceSpecificProperties">
        /// All Custom-Ident attributes which are not specified in the Identification
        /// service e.g. "ProtocolVersion" for FF.
        /// </param>
        /// <param name="deviceTypeId">Device type guid.</param>
        public CustomIdentAttributesFdt3(
            FdtList<DeviceIdentValue<string>> protocolSpecificProperties,
            FdtList<DeviceIdentValue<string>> deviceSpecificProperties,
            Guid deviceTypeId)
        {
            // The device type id is stored but is not used by any member of this class.
            this.deviceTypeId = deviceTypeId;
            this.customIdentValues = new List<CustomIdentValue>();

            this.FillCustomIdentValues(protocolSpecificProperties, deviceSpecificProperties);
        }

        /// <summary>
        /// Gets the array of CustomIdent values.
        /// </summary>
        public CustomIdentValue[] CustomIdentValues
        {
            get
            {
                // An empty collection is reported as null rather than as a zero-length array, so
                // callers must check for null.
                if (this.customIdentValues.Count == 0)
                {
                    return null;
                }
                else
                {
                    return this.customIdentValues.ToArray();
                }
            }
        }

        /// <summary>
        /// Gets a value indicating whether any custom attributes are defined.
        /// </summary>
        public bool HasCustomAttributes
        {
            get { return this.customIdentValues.Count != 0; }
        }

        /// <summary>
        /// Copies a customIdent array to another array.
        /// </summary>
        /// <param name="array">Target custom ident array.</param>
        /// <param name="index">First target array index.</param>
        public void CopyTo(Array array, int index)
        {
            // Just copy all properties
            Array.Copy(this.customIdentValues.ToArray(), 0, array, index, this.customIdentValues.Count);
        }

        /// <summary>
        /// Gets a value indicating whether this instance is thread safe.
        /// This method always returns false. Don't rely on this method.
        /// </summary>
        public bool IsSynchronized
        {
            // There is no locking, so callers must serialize any concurrent access themselves.
            get { return false; }
        }

        /// <summary>
        /// Gets the number of custom identification properties.
        /// </summary>
        public int Count
        {
            get { return this.customIdentValues.Count; }
        }

        /// <summary>
        /// Gets an object which can be used to synchronizing access.
        /// </summary>
        public object SyncRoot
        {
            // A null SyncRoot means callers cannot lock on it; external synchronization must use
            // some other object.
            get { return null; }
        }

        /// <summary>
        /// Copies the custom identification properties to an target array.
        /// </summary>
        /// <param name="array">The target array.</param>
        /// <param name="index">Index offset to start copy.</param>
        public void CopyTo(CustomIdentValue[] array, int index)
        {
            ((ICollection)this).CopyTo(array, index);
        }

        /// <summary>
        /// Gets an enumerator to enumerate over all custom identification properties.
        /// </summary>
        /// <returns>An enumerator to enumerate over all custom
        /// identification properties.</returns>
        public IEnumerator GetEnumerator()
        {
            // This enumerates the live list and does not take a snapshot.
            return this.customIdentValues.GetEnumerator();
        }

        /// <summary>
        /// Fills the list of CustomIdentValue objects.
        /// </summary>
        /// <param name="protocolSpecificProperties">
        /// All Custom-Ident attributes which are specified in the Identification service
        /// e.g. "ProtocolVersion" for Profibus.
        /// </param>
        /// <param name="deviceSpecificProperties">
        /// All Custom-Ident attributes which are not specified in the Identification service
        /// e.g. "ProtocolVersion" for FF.
        /// </param>
        private void FillCustomIdentValues(
            FdtList<DeviceIdentValue<string>> protocolSpecificProperties,
            FdtList<DeviceIdentValue<string>> deviceSpecificProperties)
        {
            // Add ProtocolSpecificProperties as CustomIdentValue objects
            if (protocolSpecificProperties != null)
            {
                // Protocol-specific entries are added first, so they always come before the
                // device-specific ones in the resulting order.
                foreach (var value in protocolSpecificProperties)
                {
                    // Each input entry, including a null one, produces exactly one output value,
                    // so Count equals the combined input count.
                    customIdentValues.Add(this.CreateCustomIdentValue(value));
                }
            }

            // Add DeviceSpecificProperties as CustomIdentValue objects
            if (deviceSpecificProperties != null)
            {
                foreach (var value in deviceSpecificProperties)
                {
                    customIdentValues.Add(this.CreateCustomIdentValue(value));
                }
            }
        }

        /// <summary>
        /// Creates a custom ident value from the specified value.
        /// </summary>
        /// <param name="value">Device ident value.</param>
        /// <returns>CustomIdentValue.</returns>
        private CustomIdentValue CreateCustomIdentValue(DeviceIdentValue<string> value)
        {
            // A concrete value takes precedence over regular expressions when both are present.
            if (value != null && !string.IsNullOrEmpty(value.Value))
            {
                return new CustomIdentValue(
                    value.ProtocolSpecificName,
                    value.Value,
                    value.ProtocolSpecificName);
            }
            else if (value != null && value.RegularExpressions != null)
            {
                // Regex-only entries get an empty value and carry their patterns in
                // RegexAttributes.
                var regexAttribute = InternalFactoryFdt3.BuildRegExpIdentAttribute(value.RegularExpressions);
                return new CustomIdentValue(value.ProtocolSpecificName, string.Empty, value.ProtocolSpecificName)
                    {
                        RegexAttributes = regexAttribute
                    };
            }

            // A null entry, or one with neither a value nor expressions, becomes an all-empty
            // placeholder instead of being dropped.
            return new CustomIdentValue(string.Empty, string.Empty, string.Empty);
        }
    }
}
