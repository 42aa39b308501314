using System;
using System.Text;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.DataContainer;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.SchemaInfo;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Serialization.DataContainer;
using Fdt.Dtm;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using System.Globalization;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Serialization.Schemas;


namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter
{
    /// <summary>
    /// base class for deserializer handling the schema infos
    /// </summary>
    internal abstract class SchemaBase<TSchemaInfo> where TSchemaInfo : SchemaInfoBase, new() 
    {
        /// <summary>
        /// The private schema information instance
        /// </summary>
        private static TSchemaInfo _schemaInfo;

        /// <summary>
        /// CTOR
        /// </summary>
        protected SchemaBase()
        {
        }

        /// <summary>
        /// To avoid getting some memory leaks we use a single static instance the schema info.
        /// </summary>
        /// <value>The schema info.</value>
        internal static TSchemaInfo SchemaInfo
        {
            get
            {
                // There is one shared instance per TSchemaInfo type, created on first access.
                if (_schemaInfo == null)
                {
                    _schemaInfo = new TSchemaInfo();
                }
                return _schemaInfo;
            }
        }

        /// <summary>
        /// Converts a byte array to hex string
        /// </summary>
        /// <param name="parsedBytes">byte array</param>
        /// <returns>string</returns>
        protected static string ByteArrayToString(byte[] parsedBytes)
        {
            StringBuilder sb = new StringBuilder();
            foreach (byte b in parsedBytes)
            {
                // Each byte becomes two lowercase hex digits, e.g. {0x01, 0xFE} gives "01fe".
                sb.AppendFormat("{0:x2}", b);
            }
            return sb.ToString();
        }
        /// <summary>
        /// Converts a hex string to byte array
        /// </summary>
        /// <param name="hexString">string with hex strings e.g. """010006FE"</param>
        /// <returns>byte array</returns>
        protected static byte[] StringToByteArray(string hexString)
        {
            int hexStringLength = hexString.Length;

            // An odd length is rejected before any parsing, e.g. "ABC".
            if (hexStringLength % 2 != 0)
            {
                throw new FormatException(RuntimeFrameResources.FormatExceptionInvalidBytaDataLength);
            }

            int numberChars = hexStringLength / 2;
            byte[] bytes = new byte[numberChars];
            int i = 0;
            int hexStringIndex = 0;
            while ( i < numberChars)
            {
                // Each two-character pair is parsed as hex with the invariant culture, e.g. "0A"
                // gives 10. Any pair that fails aborts the whole conversion.
                if (byte.TryParse(hexString.Substring(hexStringIndex, 2), System.Globalization.NumberStyles.HexNumber, CultureInfo.InvariantCulture, out bytes[i]) == false)
                {
                    throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidByteHexString, "hexString");
                }
                i++;
                hexStringIndex += 2;
            }
            return bytes;
        }
    }
}
