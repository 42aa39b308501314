namespace MelmeNix.Runtime
{
    /// <summary>
    /// Names of the custom attribute XML; the resources are not part of the sources, each answers with its own
    /// name.
    /// </summary>
    internal static class OtherResourceHelper
    {
        public static string CustomAttributesTagName
        {
            get { return "CustomAttributesTagName"; }
        }

        public static string CustomAttributeTagName
        {
            get { return "CustomAttributeTagName"; }
        }

        public static string CustomAttributeNameTagName
        {
            get { return "CustomAttributeNameTagName"; }
        }

        public static string CustomAttributeValueTagName
        {
            get { return "CustomAttributeValueTagName"; }
        }

        public static string CustomAttributeScopeTagName
        {
            get { return "CustomAttributeScopeTagName"; }
        }
    }
}

namespace MelmeNix.Runtime.Resources
{
    /// <summary>
    /// Texts of the engineering data readers of version 3.0.0; the resources are not part of the sources, each
    /// answers with its own name.
    /// </summary>
    internal static class PersistenceResources
    {
        public static string WrongChannelNodeVersion
        {
            get { return "WrongChannelNodeVersion"; }
        }

        public static string WrongDTMEngineeringVersion
        {
            get { return "WrongDTMEngineeringVersion"; }
        }

        public static string WrongNodeType
        {
            get { return "WrongNodeType"; }
        }

        public static string WrongProjectEngineeringVersion
        {
            get { return "WrongProjectEngineeringVersion"; }
        }

        public static string WrongTopologyNodeVersion
        {
            get { return "WrongTopologyNodeVersion"; }
        }

        public static string WrongTopologyVersion
        {
            get { return "WrongTopologyVersion"; }
        }
    }
}

namespace MelmeNix.Runtime.Resources
{
    /// <summary>
    /// Texts of the FDT versioning; the resources are not part of the sources, each answers with its own name.
    /// </summary>
    internal static class FrameResources
    {
        public static string DtmRuntimeFactoryFrameScopeRouter001
        {
            get { return "DtmRuntimeFactoryFrameScopeRouter001"; }
        }

        public static string DtmRuntimeFactoryFrameScopeRouter002
        {
            get { return "DtmRuntimeFactoryFrameScopeRouter002"; }
        }
    }

    /// <summary>
    /// Texts of the FDT factories; the resources are not part of the sources, each answers with its own name.
    /// </summary>
    internal static class Fdt
    {
        public static string IMultiFactoryEntryProvider011
        {
            get { return "IMultiFactoryEntryProvider011"; }
        }
    }
}
