/*
 * Base class for the synchronous parent, child and sibling node queries. Its constructor resolves
 * the frame project and the FDT interop manager from the IoC container. Derived jobs read the
 * topology and the DTM list through FrameProject. Every derived job calls GetTopologyNode to turn
 * a DTM list item plus a channel reference into a TopologyNode. Cleanup clears both references, so
 * derived overrides call it and must not use either reference afterwards.
 */
using System;
using System.Globalization;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Frame;
using MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using Fdt.Transformers;
using MelmeNix.Runtime.Resources;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>
    /// Represents the job that operates on the FDT topology.
    /// </summary>
    internal abstract class GetXxxNodesJob : SynchronousCallbackJob
    {
        #region Fields

        private IFdtInteropManager _fdtInteropManager;

        #endregion

        #region Con- / Destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="GetXxxNodesJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        protected GetXxxNodesJob(BaseAspects baseAspects)
            : base(baseAspects)
        {
            // The project is taken from the FDT 2 container environment at construction, so the
            // job works on the project that is current at that moment.
            var fdt2DtmContainerEnvironment = IocContainer.Resolve<IFdt2DtmContainerEnvironment>();
            FrameProject = fdt2DtmContainerEnvironment.FrameProject;
            _fdtInteropManager = IocContainer.Resolve<IFdtInteropManager>();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets the <see cref="FrameProject"/>
        /// </summary>
        protected FrameProject FrameProject { get; private set; }

        #endregion

        #region Public Methods

        /// <summary>
        /// <see cref="Cleanup"/>
        /// </summary>
        protected override void Cleanup()
        {
            // Both references are set to null. A derived ExecuteImpl or GetTopologyNode that runs
            // after this would find neither.
            FrameProject = null;
            _fdtInteropManager = null;
        }

        /// <summary>
        /// Gets the topology node.
        /// </summary>
        /// <param name="listItem">The list item.</param>
        /// <param name="parentInfo">The parent channel reference.</param>
        /// <returns>A topology note.</returns>
        protected TopologyNode GetTopologyNode(IDTMListItem listItem, ChannelReference parentInfo)
        {
            // The list item's DTMID string is turned back into the Guid that the TopologyNode
            // carries.
            var systemTag = GuidConverter.StringToGuid(listItem.DTMID);
            var tag = listItem.TAG;
            TypeInfoProvider typeInfoProvider = listItem.DTMTypeInfo;
            TypeInfo typeInfo = null;

            // An FDT 2.x provider supplies its type info directly. An FDT 1.2 provider only has
            // XML, which the interop manager's transformer converts. Any other version leaves
            // typeInfo null.
            if (typeInfoProvider.SupportedFDTVersion.IsFdt2X)
            {
                typeInfo = ((Fdt2TypeInfoProvider)typeInfoProvider).Fdt2TypeInfo;
            }
            else if (typeInfoProvider.SupportedFDTVersion.IsFdt12X)
            {
                string fdt1TypeInfo = ((Fdt12xTypeInfoProvider)typeInfoProvider).XmlDeviceTypeInfo;
                DtmTypeTransformer transformer = _fdtInteropManager.GetTypeTransformer();
                try
                {
                    // A null from the transformer is logged on the list item but not thrown, so
                    // that item simply gets no node.
                    typeInfo = transformer.CreateDeviceTypeInfo(fdt1TypeInfo);
                    if (typeInfo == null)
                    {
                        ((DtmListItemBase)listItem).LogDtmEvent(
                            LogEventTypeEnum.exception,
                            string.Format(CultureInfo.InvariantCulture, TopologyResources.GetXxxNodesJob001, TopologyResources.GetXxxNodesJob002));
                    }
                }
                catch (Exception e)
                {
                    ((DtmListItemBase)listItem).LogDtmEvent(
                        LogEventTypeEnum.exception,
                        string.Format(CultureInfo.InvariantCulture, TopologyResources.GetXxxNodesJob001, e.Message));
                    // Transformer exceptions are logged with their message and then swallowed, and
                    // the caller skips this item.
                    typeInfo = null;
                }
            }

            TopologyNode returnValue = null;
            // Null is returned whenever no type info was obtained. Callers test for null and leave
            // the item out.
            if (typeInfo != null)
            {
                returnValue = new TopologyNode(systemTag, tag, typeInfo, parentInfo);
            }

            return returnValue;
        }

        #endregion
    }
}
