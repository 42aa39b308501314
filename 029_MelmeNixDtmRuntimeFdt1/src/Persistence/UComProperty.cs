using System.Runtime.Serialization;
using Interop;
using Interop.NativeUtilities;

namespace MelmeNix.DtmRuntime.Fdt1.Persistence
{
    /// <summary>
    /// This class is used by the serialization methods < UComPropertyBag* OEM FDT Container Class> and <PersistentStream OEM FDT Container Class> when serializing all property variants
    /// added by the < UComStream OEM FDT Container Class>.
    /// The property name and the variant value are serialized.
    /// If the value type is byte[] no additional variant type information is needed for the deserialization,
    /// otherwise the variant type specification is also written to the memory stream.
    /// Ulong property types are serialized as long types.
    /// </summary>
    [DataContract]
    internal sealed class UComProperty
    {
        #region private data member
        /// <summary>
        /// The live value is not a data member; only its binary form "v" and its type "t" are
        /// persisted, together with "n".
        /// </summary>
        private object _valueVariant;

        [DataMember(Name ="v")]
        private byte[] _valueBin;

        [DataMember(Name = "t")]
        private ushort _variantType;
        #endregion

        #region constructor / destructor

        /// <summary>
        /// Standard constructor.
        /// </summary>
        /// <param name="name">Name of the property. Must not be null</param>
        /// <param name="variant">Value variant.</param>
        public UComProperty(string name, object variant)
        {
            Name = name; ValueVariant = variant;
        }

        /// <summary>
        /// Deserialization constructor.
        /// </summary>
        /// <param name="name">Name of the property</param>
        /// <param name="data">Binary Representation of the Property Value</param>
        /// <param name="variantType">Type of the Variant</param>
        public UComProperty(string name, byte[] data, ushort variantType)
        {
            Name = name;

            //data might be null in case of empty enum arrays.

            _valueBin = data;
            _variantType = variantType;
        }

        #endregion

        #region properties
        /// <summary>
        /// Name of the property
        /// </summary>
        [DataMember(Name="n")]
        public string Name { get; private set; }        
        
        /// <summary>
        /// Variant value.
        /// </summary>
        public object ValueVariant
        {
            get { return _valueVariant; }
            set { _valueVariant = value; }
        }

        /// <summary>
        /// The binary value of the VARIANT.
        /// </summary>
        public byte[] ValueBin
        {
            get { return _valueBin; }            
        }        
        
        /// <summary>
        /// Variant Type
        /// </summary>
        public ushort VariantType
        {
            get { return _variantType; }
        }
        #endregion

        #region public methods

        /// <summary>
        /// Serialize to binary representation
        /// </summary>
        /// <param name="variantFormatter">Configure how serialization must happen. </param>
        internal void Serialize(IComVariantFormatter variantFormatter)
        {
            // Size 0 is only a starting capacity; the formatter writes the variant and sets its
            // type code, and both are kept together.
            using (var stream = new UComStream(0))
            {                
                variantFormatter.SerializeVariant(_valueVariant, stream, out _variantType);
                _valueBin = stream.ToArray();
            }
        }

        /// <summary>
        /// Deserialize from binary representation to com VARIANT OLE objects.
        /// </summary>
        /// <param name="variantFormatter">Configure how data must be deserialized.</param>
        public void Deserialize(IComVariantFormatter variantFormatter)
        {
            // A null _valueBin, which can happen for empty enum arrays, is passed straight to
            // UComStream.
            using (var stream = new UComStream(_valueBin))
            {
                _valueVariant = variantFormatter.DeserializeVariant(stream, _variantType);
            }
        }

        #endregion
    }
}
