using System.Runtime.Serialization;

namespace AppDomainExtension.Configuration
{
    /// <summary>
    /// Configuration options for the <see cref="AppDomainExtensionManager"/>.
    /// </summary>
    [DataContract]
    public class AppDomainExtensionConfiguration
    {
        /// <summary>
        /// Desired mode how to create new application domains upon
        /// object loading.
        /// <see cref="AppDomainExtension.Configuration.AppDomainCreationMode"/>
        /// </summary>
        [DataMember]
        public AppDomainCreationMode AppDomainCreationMode { get; set; }
    }
}
