/*
 * A singleton parameter info for null values. Both serialization hooks do nothing, so it never
 * fills any data and writes only the prolog with a data length of 0.
 */
namespace Fdt.InteractionManagement.Logging.ParameterInfos
{
    using System.IO;

    using Fdt.InteractionManagement.Logging.ParameterInfos.Enums;

    /// <summary>
    /// The parameter info of a null value; it has no data.
    /// </summary>
    internal sealed class NullParameterInfo : ParameterInfoBase
    {
        /// <summary>
        /// Shared by every null parameter; the private constructor leaves this field as the one
        /// instance the class creates.
        /// </summary>
        internal static readonly NullParameterInfo Value = new NullParameterInfo();

        private NullParameterInfo()
        {
        }

        internal override ParameterInfoType ParameterInfoType
        {
            get { return ParameterInfoType.NullParameterInfo; }
        }

        protected override void DoSerialize(Stream stream)
        {
        }

        protected override void DoDeserialize(Stream stream)
        {
        }
    }
}
