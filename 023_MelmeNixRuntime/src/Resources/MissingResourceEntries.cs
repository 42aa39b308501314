/*
 * Adds text properties to three partial resource classes, each looking up the entry whose key is
 * the property's own name, for the culture in resourceCulture, through the ResourceManager its
 * class supplies. The properties join the other parts of the same classes, so their names must not
 * repeat members already declared there. No text is cached here; every read of a property does a
 * new lookup.
 */
namespace MelmeNix.Runtime.Resources
{
    /// <summary>Texts the code uses that the designer file of RuntimeFrameResources lacks; each answers with its own name.</summary>
    internal partial class RuntimeFrameResources
    {
        /// <summary>
        /// The key string must match both the property name and the resource entry; a property
        /// renamed without its key keeps looking up the old name.
        /// </summary>
        internal static string InternalCancelException
        {
            get { return ResourceManager.GetString("InternalCancelException", resourceCulture); }
        }

        internal static string RuntimeFrameExceptionICompleteImport
        {
            get { return ResourceManager.GetString("RuntimeFrameExceptionICompleteImport", resourceCulture); }
        }

        internal static string EX_InvalidGUIDStringFormat
        {
            get { return ResourceManager.GetString("EX_InvalidGUIDStringFormat", resourceCulture); }
        }

        internal static string InvalidOperationExceptionAddExistingDtm
        {
            get { return ResourceManager.GetString("InvalidOperationExceptionAddExistingDtm", resourceCulture); }
        }

        internal static string InvalidOperationExceptionDtmInformationRequestedButDtmWasNotFound
        {
            get { return ResourceManager.GetString("InvalidOperationExceptionDtmInformationRequestedButDtmWasNotFound", resourceCulture); }
        }

        internal static string ArgumentExceptionUseNullRef
        {
            get { return ResourceManager.GetString("ArgumentExceptionUseNullRef", resourceCulture); }
        }

        /// <summary>
        /// The four FdtRegistryReader keys are paired by kind: a "SearchingIn" and a "ReadingFile"
        /// text each for transformer and protocol manifests, plus one "CouldNotDeserialize" text
        /// for each kind.
        /// </summary>
        internal static string FdtRegistryReaderGetTransformerManifestsSearchingIn
        {
            get { return ResourceManager.GetString("FdtRegistryReaderGetTransformerManifestsSearchingIn", resourceCulture); }
        }

        internal static string FdtRegistryReaderGetTransformerManifestsReadingFile
        {
            get { return ResourceManager.GetString("FdtRegistryReaderGetTransformerManifestsReadingFile", resourceCulture); }
        }

        internal static string FdtRegistryReaderGetTransformerManifestsCouldNotDeserializeTransformerManifest
        {
            get { return ResourceManager.GetString("FdtRegistryReaderGetTransformerManifestsCouldNotDeserializeTransformerManifest", resourceCulture); }
        }

        internal static string FdtRegistryReaderGetProtocolManifestsSearchingIn
        {
            get { return ResourceManager.GetString("FdtRegistryReaderGetProtocolManifestsSearchingIn", resourceCulture); }
        }

        internal static string FdtRegistryReaderGetProtocolManifestsReadingFile
        {
            get { return ResourceManager.GetString("FdtRegistryReaderGetProtocolManifestsReadingFile", resourceCulture); }
        }

        internal static string FdtRegistryReaderGetProtocolManifestsCouldNotDeserializeProtocolManifest
        {
            get { return ResourceManager.GetString("FdtRegistryReaderGetProtocolManifestsCouldNotDeserializeProtocolManifest", resourceCulture); }
        }

        /// <summary>
        /// The DTM manifest file names have their own pair of texts, "SearchingIn" and
        /// "AddingFile", with no deserialization text among them.
        /// </summary>
        internal static string FdtRegistryReaderGetDtmManifestFileNamesSearchingIn
        {
            get { return ResourceManager.GetString("FdtRegistryReaderGetDtmManifestFileNamesSearchingIn", resourceCulture); }
        }

        internal static string FdtRegistryReaderGetDtmManifestFileNamesAddingFile
        {
            get { return ResourceManager.GetString("FdtRegistryReaderGetDtmManifestFileNamesAddingFile", resourceCulture); }
        }

        /// <summary>
        /// The FdtInteropException keys from here on share one prefix; each is a separate entry and
        /// is looked up on its own.
        /// </summary>
        internal static string FdtInteropExceptionTransformerManifestMissingOrInvalid
        {
            get { return ResourceManager.GetString("FdtInteropExceptionTransformerManifestMissingOrInvalid", resourceCulture); }
        }

        internal static string FdtInteropExceptionTransformerAssemblyFailedToLoadFrom
        {
            get { return ResourceManager.GetString("FdtInteropExceptionTransformerAssemblyFailedToLoadFrom", resourceCulture); }
        }

        internal static string FdtInteropExceptionTransformerAssemblyFailedToLoad
        {
            get { return ResourceManager.GetString("FdtInteropExceptionTransformerAssemblyFailedToLoad", resourceCulture); }
        }

        internal static string FdtInteropExceptionLoadingTransformerTypeAttributeFromTransformerAssemblyFailed
        {
            get { return ResourceManager.GetString("FdtInteropExceptionLoadingTransformerTypeAttributeFromTransformerAssemblyFailed", resourceCulture); }
        }

        internal static string FdtInteropExceptionMissingTransformerTypeAttributeInTransformerAssembly
        {
            get { return ResourceManager.GetString("FdtInteropExceptionMissingTransformerTypeAttributeInTransformerAssembly", resourceCulture); }
        }

        /// <summary>
        /// The three "FailedToCreate" texts each belong to one kind of schema transformer and are
        /// not interchangeable.
        /// </summary>
        internal static string FdtInteropExceptionFailedToCreateDtmParameterSchemaTransformer
        {
            get { return ResourceManager.GetString("FdtInteropExceptionFailedToCreateDtmParameterSchemaTransformer", resourceCulture); }
        }

        internal static string FdtInteropExceptionFailedToCreateFdtChannelParameterSchemaTransformer
        {
            get { return ResourceManager.GetString("FdtInteropExceptionFailedToCreateFdtChannelParameterSchemaTransformer", resourceCulture); }
        }

        internal static string FdtInteropExceptionFailedToCreateFdtCommunicationSchemaTransformer
        {
            get { return ResourceManager.GetString("FdtInteropExceptionFailedToCreateFdtCommunicationSchemaTransformer", resourceCulture); }
        }

        /// <summary>
        /// This is the last key of RuntimeFrameResources; a text added for that class goes inside
        /// this block so it uses that class's ResourceManager.
        /// </summary>
        internal static string FdtInteropExceptionTransformerAssemblyDoesNotExist
        {
            get { return ResourceManager.GetString("FdtInteropExceptionTransformerAssemblyDoesNotExist", resourceCulture); }
        }
    }

    /// <summary>Texts the code uses that the designer file of TopologyResources lacks; each answers with its own name.</summary>
    internal partial class TopologyResources
    {
        /// <summary>
        /// The Topology keys are bare numbered names, and the property name repeats the key
        /// exactly, numbers included.
        /// </summary>
        internal static string Topology036
        {
            get { return ResourceManager.GetString("Topology036", resourceCulture); }
        }

        internal static string Topology037
        {
            get { return ResourceManager.GetString("Topology037", resourceCulture); }
        }

        internal static string Topology044
        {
            get { return ResourceManager.GetString("Topology044", resourceCulture); }
        }

        internal static string Topology045
        {
            get { return ResourceManager.GetString("Topology045", resourceCulture); }
        }

        /// <summary>
        /// These five are read from TopologyResources, so the same key in another class's resources
        /// would not be found through them.
        /// </summary>
        internal static string Topology046
        {
            get { return ResourceManager.GetString("Topology046", resourceCulture); }
        }
    }

    /// <summary>Texts the code uses that the designer file of FrameProjectResources lacks; each answers with its own name.</summary>
    internal partial class FrameProjectResources
    {
        /// <summary>
        /// The TopologyNodeCollection keys run from 005 to 011 without a gap and are looked up in
        /// FrameProjectResources, not TopologyResources.
        /// </summary>
        internal static string TopologyNodeCollection005
        {
            get { return ResourceManager.GetString("TopologyNodeCollection005", resourceCulture); }
        }

        internal static string TopologyNodeCollection006
        {
            get { return ResourceManager.GetString("TopologyNodeCollection006", resourceCulture); }
        }

        internal static string TopologyNodeCollection007
        {
            get { return ResourceManager.GetString("TopologyNodeCollection007", resourceCulture); }
        }

        internal static string TopologyNodeCollection008
        {
            get { return ResourceManager.GetString("TopologyNodeCollection008", resourceCulture); }
        }

        internal static string TopologyNodeCollection009
        {
            get { return ResourceManager.GetString("TopologyNodeCollection009", resourceCulture); }
        }

        internal static string TopologyNodeCollection010
        {
            get { return ResourceManager.GetString("TopologyNodeCollection010", resourceCulture); }
        }

        /// <summary>
        /// A key that no entry in the resources carries makes ResourceManager.GetString give back
        /// null, which callers of these properties receive unchanged.
        /// </summary>
        internal static string TopologyNodeCollection011
        {
            get { return ResourceManager.GetString("TopologyNodeCollection011", resourceCulture); }
        }
    }
}
