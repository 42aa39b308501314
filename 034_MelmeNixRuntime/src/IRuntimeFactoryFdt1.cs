using Fdt.Dtm;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Factory for the objects specific to older-generation DTMs.
    /// </summary>
    public interface IRuntimeFactoryFdt1
    {
        /// <summary>
        /// Creates a validator object of type IFdt1Validator according to the requested schema version.
        /// </summary>
        /// <param name="xmlSchemaPath">Defines the search path for referenced XML schemas.</param>
        /// <param name="validateForFdtXmlSchema">
        /// If true the factory creates a XML validator for our native FDT XML schema, otherwise
        /// validation for the DTMs XML schema will be created.
        /// </param>
        IFdt1Validator CreateFdt1Validator(string xmlSchemaPath, bool validateForFdtXmlSchema);

        /// <summary>
        /// Creates an object of type ITypeInfoProviderFdt1, which contains general and FDT1.2.x specific information about
        /// a specific DTM.
        /// </summary>
        /// <param name="dtmCategory">The category of the DTM, which was found in the DTM catalog.</param>
        /// <param name="dtmProgId">The DTM's ProgId, in case of an communication or device DTM.</param>
        /// <param name="dtmDeviceTypeInfo">
        /// Complete XML device type information, containing attribute InterfaceVersion and
        /// DeviceCommunication (if property supportedFdtVersion says that the DTM supports the FDT1.2.x interface).
        /// </param>
        /// <param name="supportedFdtVersion">
        /// Indicates what fdt versions are supported by the DTM, which was determined by the pFdtInfoReader interface
        /// in IDtmRegistration::RegisterWithRegistrar() of an already instantiated DTM.
        /// </param>
        ITypeInfoProviderFdt1 CreateTypeInfoProvider(DtmCategory dtmCategory, string dtmProgId, string dtmDeviceTypeInfo, FDTVersion supportedFdtVersion);
    }
}
