using MelmeNix.Runtime.Xml;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Proxy interface to control (up to) FDT1.2 active module DTM objects.
    /// </summary>
    public interface IModuleProxy
    {
        #region Properties

        /// <summary>
        /// Module specific parameters, which are passed in the DTM environment.
        /// </summary>
        DTMParameterXml DTMParameters
        {
            get;
            set;
        }

        /// <summary>
        /// Module's Identifier
        /// </summary>
        string ModuleID
        {
            get;
        }

        /// <summary>
        /// Informs whether the module has at least one assigned communication channel.
        /// </summary>
        bool HasCommChannels
        {
            get;
        }

        /// <summary>
        /// Access to the module's communication channels.
        /// </summary>
        ICommChannelProxyList CommChannels
        {
            get;
        }

        /// <summary>
        /// Informs whether the module has at least one assigned process channel.
        /// </summary>
        bool HasProcessChannels
        {
            get;
        }

        /// <summary>
        /// Access to the module's process channels.
        /// </summary>
        IProcessChannelProxyList ProcessChannels
        {
            get;
        }

        /// <summary>
        /// Descriptor of the module's FDTXmlFunctions or null in case there was nothing defined in method IDtmFunction::GetDtmFunctions().
        /// </summary>
        string FDTXmlFunctions
        {
            get;
        }

        /// <summary>
        /// Interface to methods and properties which allow limited access to the information contained in element
        /// DTMFunctions of the XML device type information.
        /// </summary>
        IDtmFunctionXml DTMFunctions
        {
            get;
        }
        #endregion
    }
}
