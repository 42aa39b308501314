using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// The runtime frame as the DTM runtimes see it: the public frame with its shared aspects.
    /// </summary>
    public interface IDtmRuntimeFrame : IRuntimeFrame, IBaseAspects
    {
    }

    /// <summary>
    /// The factories of the FDT version runtimes, indexed by FDT major version (slot 0 and disabled versions hold
    /// null objects).
    /// </summary>
    public interface IDtmRuntimeFactories
    {
        System.Collections.Generic.List<IDtmRuntimeCatalog> CreateRuntimeCatalogs(IBaseAspects diagAspects, IDTMCatalog dtmCatalog, DTMCatalogDataset catalogSettingsData);

        System.Collections.Generic.List<ICatalogVerifier> CreateCatalogVerifier(IBaseAspects diagAspects);

        IDtmRuntimeFactoryFrameScope[] CreateFrameScopeFactories(IBaseAspects diagAspects, IDtmRuntimeFrame defaultFrameScope);

        IDtmRuntimeFactoryProjectScope[] CreateProjectScopeFactories(IBaseAspects diagAspects, IDtmRuntimeProject defaultProjectScope);

        bool IsFdtVersionEnabled(int fdtMajorVersion);
    }

    /// <summary>
    /// Creates the DTM container manager of each FDT version for a project.
    /// </summary>
    public interface IDtmContainerManagersFactory
    {
        IDtmContainerManagerBase[] CreateDtmContainerManagers(MelmeNix.Runtime.Callbacks.IEnvironment environment);
    }
}

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// A communication channel node of the topology (a channel of a DTM or of the environment).
    /// </summary>
    public interface IDtmRuntimeCommChannelNode : IDtmRuntimeTopologyNode, MelmeNix.Runtime.ICommChannelNode
    {
    }
}
