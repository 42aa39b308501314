namespace Fdt.InteractionManagement.Logging.ParameterInfos
{
    using System;
    using System.Globalization;
    using System.IO;

    using Fdt.InteractionManagement.Interactors;
    using Fdt.InteractionManagement.Logging.ParameterInfos.Enums;

    /// <summary>
    /// An interactor parameter.
    /// </summary>
    internal class InteractorParameterInfo : ParameterInfoBase
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="InteractorParameterInfo"/> class.
        /// </summary>
        /// <param name="argument">The argument.</param>
        internal InteractorParameterInfo(InteractorBase argument)
        {
            if (argument == null)
            {
                throw new ArgumentNullException("argument");
            }

            // Only the id is stored; the interactor object is not kept.
            Parameter = argument.InteractorId;
            ParameterType = argument.WrappedObjectType.FullName;

            Serialize();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="InteractorParameterInfo"/> class.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <param name="version">The version of the parameter info serialization format.</param>
        internal InteractorParameterInfo(byte[] data, ParameterInfoVersion version)
            : base(data, version)
        {
            Deserialize();
        }

        /// <summary>
        /// Gets the parameter info type.
        /// </summary>
        internal override ParameterInfoType ParameterInfoType
        {
            get
            {
                return ParameterInfoType.InteractorParameterInfo;
            }
        }

        /// <summary>
        /// Perform a serialization of the parameter info into the passed stream.
        /// </summary>
        /// <param name="stream">The stream to serialize into.</param>
        protected override void DoSerialize(Stream stream)
        {
            BinaryWriter writer = new BinaryWriter(stream);
            // The id is written as text, for example "Interactor #7", so reading back gives a
            // string and not a uint.
            writer.Write(string.Format(CultureInfo.InvariantCulture, "Interactor #{0}", (uint)Parameter));
            writer.Write(ParameterType);
        }

        /// <summary>
        /// Perform a deserialization from the passed stream.
        /// </summary>
        /// <param name="stream">The stream to deserialize from.</param>
        protected override void DoDeserialize(Stream stream)
        {
            using (var reader = new BinaryReader(stream))
            {
                // Parameter is a string here, unlike the uint set by the other constructor, so
                // DoSerialize's uint cast would throw on a deserialized instance.
                Parameter = reader.ReadString();
                ParameterType = reader.ReadString();
            }
        }
    }
}
