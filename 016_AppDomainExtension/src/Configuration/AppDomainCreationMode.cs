using System.Runtime.Serialization;

namespace AppDomainExtension.Configuration
{
    /// <summary>
    ///   Contains constants for appdomain creation modes
    /// </summary>
    [DataContract]
    public enum AppDomainCreationMode
    {
        /// <summary>
        /// Serialized by data contract, so renaming or reordering members affects stored or
        /// transmitted configuration.
        /// </summary>
        [EnumMember]
        Off,
        [EnumMember]
        SharedAppDomain,
        [EnumMember]
        OneAppDomainPerFdtObject,
        [EnumMember]
        OneAppDomainPerDtm
    }
}
