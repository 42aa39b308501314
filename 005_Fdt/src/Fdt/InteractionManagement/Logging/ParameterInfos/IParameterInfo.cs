namespace Fdt.InteractionManagement.Logging.ParameterInfos
{
    using System.IO;

    /// <summary>
    /// A logged argument, return value or property value, captured at logging time.
    /// </summary>
    public interface IParameterInfo
    {
        object Parameter { get; }

        string ParameterType { get; }

        /// <summary>
        /// Writes the parameter info in the format <see cref="ParameterInfoFactory.CreateParameterInfoFromStream"/> reads.
        /// </summary>
        void WriteToStream(Stream stream);
    }
}
