using Fdt;
using Fdt.Dtm;
using System;
using System.Collections;
using System.Collections.Generic;

using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    /// <summary>
    /// Class providing the functionality of handling a group of <see cref="CustomIdentValue"/> objects.
    /// </summary>
    internal class CustomIdentAttributesFdt2 : IEnumerable, ICustomIdentAttributes, ICollection
    {
        /// <summary>
        /// The list of <see cref="CustomIdentValue"/> objects.
        /// </summary>
        private readonly List<CustomIdentValue> customIdentValues;
        
        /// <summary>
        /// The protocol ID.
        /// </summary>
        private readonly Guid protocolId;

        /// <summary>
        /// Initializes a new instance of the <see cref="CustomIdentAttributesFdt2"/> class .
        /// </summary>
        /// <param name="protocolSpecificProperties">The protocol specific <see cref="DeviceIdentValue{string}"/> list.</param>
        /// <param name="deviceSpecificProperties">The device specific <see cref="DeviceIdentValue{string}"/> list.</param>
        /// <param name="protocolId">The protocol ID.</param>
        public CustomIdentAttributesFdt2( FdtList<DeviceIdentValue<string>> protocolSpecificProperties, FdtList<DeviceIdentValue<string>> deviceSpecificProperties, Guid protocolId )
        {
            this.protocolId = protocolId;
            // Filled once in the constructor and never changed afterwards, so Count and
            // HasCustomAttributes stay fixed for the instance.
            customIdentValues = new List<CustomIdentValue>();

            // Protocol-specific values come first, then device-specific ones; enumeration and
            // CopyTo keep that order.
            AddIdentValues( protocolSpecificProperties, deviceSpecificProperties );
        }

        /// <summary>
        /// Gets the list of <see cref="CustomIdentValue"/> objects.
        /// </summary>
        /// <value>The <see cref="CustomIdentValue"/> array.</value>
        public CustomIdentValue[] CustomIdentValues
        {
            get
            {
                // An empty collection is reported as null rather than as an empty array, so
                // callers must check for null.
                return ( ( customIdentValues.Count == 0 ) ? null : customIdentValues.ToArray() );
            }
        }

        /// <summary>
        /// Gets a value indicating whether this instance has custom attributes.
        /// </summary>
        /// <value><see langword="true"/> if this instance has custom attributes; otherwise, <see langword="false"/>.</value>
        public bool HasCustomAttributes
        {
            get { return ( customIdentValues.Count != 0 ); }
        }

		/// <summary>
		/// Gets a value indicating whether access to the Array is synchronized (thread safe).
		/// </summary>
		/// <value>Always <see langword="false"/></value>
		public bool IsSynchronized {
			get { return false; }
		}
		/// <summary>
		/// Gets the number of elements contained in the Array.
		/// </summary>
		public int Count {
			get { return customIdentValues.Count; }
		}
		/// <summary>
		/// Gets an object that can be used to synchronize access to the Array.
		/// </summary>
		public object SyncRoot {
			// No synchronisation object is offered; callers cannot lock on SyncRoot.
			get { return null; }
		}

		/// <summary>
		/// Copies the elements of the Array to an Array, starting at a particular Array index.
		/// </summary>
		/// <param name="array">The destination <see cref="Array"/>.</param>
		/// <param name="index">The index.</param>
		public void CopyTo( Array array, int index )
		{
			// Copies through a fresh array, so the usual Array.CopyTo bounds and type checks apply
			// to the destination.
			customIdentValues.ToArray().CopyTo( array, index );
		}

		/// <summary>
		/// Copies the elements of the Array to an Array, starting at a particular Array index.
		/// </summary>
		/// <param name="array">The destination <see cref="Array"/>.</param>
		/// <param name="index">The index.</param>
		public void CopyTo( CustomIdentValue[] array, int index )
		{
			( ( ICollection )this ).CopyTo( array, index );
		}

		/// <summary>
		/// Returns an enumerator that can iterate through the Array.
		/// </summary>
		/// <returns>An <see cref="IEnumerator"></see> for the entire Array.</returns>
		public IEnumerator GetEnumerator()
		{
			return customIdentValues.GetEnumerator();
		}

        #region Helper methods

        private void AddIdentValues( FdtList<DeviceIdentValue<string>> protocolSpecificProperties, FdtList<DeviceIdentValue<string>> deviceSpecificProperties )
        {
            if( protocolSpecificProperties != null )
            {
                // The FdtList is cast to List; this cast throws if the list is some other kind of
                // object.
                foreach( DeviceIdentValue<string> protocolValue in ( List<DeviceIdentValue<string>> )protocolSpecificProperties )
                {
                    customIdentValues.Add( CreateCustomIdentValue( protocolValue ) );
                }
            }

            if( deviceSpecificProperties != null )
            {
                foreach( DeviceIdentValue<string> deviceValue in ( List<DeviceIdentValue<string>> )deviceSpecificProperties )
                {
                    customIdentValues.Add( CreateCustomIdentValue( deviceValue ) );
                }
            }
        }

        private CustomIdentValue CreateCustomIdentValue( DeviceIdentValue<string> identValue )
        {
            // A plain value takes precedence over regular expressions when both are present.
            if( ( identValue != null ) && !string.IsNullOrEmpty( identValue.Value ) )
            {
                return new CustomIdentValue( identValue.ProtocolSpecificName, identValue.Value, identValue.ProtocolSpecificName );
            }

            if( ( identValue != null ) && ( identValue.RegularExpressions != null ) )
            {
                RegExpIdentAttribute regexAttribute = InternalFactoryFdt2.BuildRegExpIdentAttribute( identValue.RegularExpressions );
                // A regex-only value keeps its name and has an empty value, with the patterns in
                // RegexAttributes.
                return new CustomIdentValue( identValue.ProtocolSpecificName, string.Empty, identValue.ProtocolSpecificName ) { RegexAttributes = regexAttribute };
            }

            // A null or empty entry still adds a placeholder, so it counts toward
            // HasCustomAttributes.
            return new CustomIdentValue( string.Empty, string.Empty, string.Empty );
        }

        #endregion
    }
}
