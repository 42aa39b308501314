/*
 * Models a communication channel as a node in a project topology. Its channel ID, caption,
 * supported protocols and FDT major version all live in the shared channel node data object, not
 * in fields of its own. RefreshCommChannelInfo fills the version and protocols by asking the
 * environment callback for this channel. It tries the FDT3 channel interface first, then FDT2,
 * then FDT1, and the first one that knows the ID wins.
 */
using System;
using System.Collections.Generic;
using MelmeNix.Common.Logging;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.Runtime.ComponentImplementation.Project
{
    internal class CommChannelNode : TopologyNodeBase, IDtmRuntimeCommChannelNode
    {
        private readonly ITopologyChannelNodeData channelNodeData;

        internal CommChannelNode(IBaseAspects aspects, IDtmRuntimeTopology topology, ITopologyNodeData nodeData, string channelId)
            : base(aspects, topology, nodeData)
        {
            // The base node data must also implement ITopologyChannelNodeData, or this cast
            // throws. The constructor also forces the passed node data's type to CommChannel.
            channelNodeData = (ITopologyChannelNodeData)TopologyNodeData;
            channelNodeData.ChannelId = channelId;
            nodeData.Type = TopologyNodeType.CommChannel;
        }

        string ICommChannelNode.ChannelID
        {
            get
            {
                {
                    return channelNodeData.ChannelId;
                }
            }
        }

        string ICommChannelNode.ChannelCaption
        {
            get
            {
                {
                    return channelNodeData.ChannelCaption;
                }
            }
            set
            {
                {
                    channelNodeData.ChannelCaption = value;
                }
            }
        }

        IReadOnlyCollection<BusProtocol> ICommChannelNode.SupportedProtocols
        {
            get
            {
                {
                    return channelNodeData.SupportedProtocols;
                }
            }
        }

        /// <summary>
        /// Set only by RefreshCommChannelInfo, to 3, 2 or 1, depending on which environment
        /// interface resolved the channel.
        /// </summary>
        public int SupportedFdtMajorVersion
        {
            get
            {
                {
                    return channelNodeData.SupportedFdtMajorVersion;
                }
            }
        }

        /// <summary>
        /// The ChannelId argument is not used. The collection holds every child node ID of this
        /// channel, taken from ChildNodes.Clone().
        /// </summary>
        public override ITopologyNodeCollection GetChildrenInChannel(string ChannelId)
        {
            {
                return DtmTopology.CreateCollectionByNodeIds((IEnumerable<string>)TopologyNodeData.ChildNodes.Clone(), null);
            }
        }

        internal void RefreshCommChannelInfo(IEnvironment Callback)
        {
            if (Callback == null)
            {
                throw new ArgumentNullException("Callback");
            }
            IDtmRuntimeFactoryProjectScope scope = IocContainer.Resolve<IDtmRuntimeFactoryProjectScope>(true);
            CommChannelInfo channelInfo = null;
            // Newest interface first. For example, a callback that implements both FDT3 and FDT2,
            // whose FDT3 channels know this ID, gets version 3, and its FDT2 channels are never
            // queried.
            IEnvironmentFdt3 environmentFdt3 = Callback as IEnvironmentFdt3;
            if (environmentFdt3 != null && environmentFdt3.EnvironmentCommChannelsFdt3 != null)
            {
                channelInfo = scope.GetEnvironmentCommChannelInfo((IEnvironmentCommChannels)environmentFdt3.EnvironmentCommChannelsFdt3, channelNodeData.ChannelId);
                if (channelInfo != null)
                {
                    channelNodeData.SupportedFdtMajorVersion = 3;
                }
            }
            // Falls back to FDT2 only when FDT3 is missing, has no channel collection, or returned
            // no info for this ID.
            if (channelInfo == null)
            {
                IEnvironmentFdt2 environmentFdt2 = Callback as IEnvironmentFdt2;
                if (environmentFdt2 != null && environmentFdt2.EnvironmentCommChannelsFdt2 != null)
                {
                    channelInfo = scope.GetEnvironmentCommChannelInfo((IEnvironmentCommChannels)environmentFdt2.EnvironmentCommChannelsFdt2, channelNodeData.ChannelId);
                    if (channelInfo != null)
                    {
                        channelNodeData.SupportedFdtMajorVersion = 2;
                    }
                }
            }
            if (channelInfo == null)
            {
                IEnvironmentFdt1 environmentFdt1 = Callback as IEnvironmentFdt1;
                if (environmentFdt1 != null && environmentFdt1.EnvironmentCommChannelsFdt1 != null)
                {
                    channelInfo = scope.GetEnvironmentCommChannelInfo((IEnvironmentCommChannels)environmentFdt1.EnvironmentCommChannelsFdt1, channelNodeData.ChannelId);
                    if (channelInfo != null)
                    {
                        channelNodeData.SupportedFdtMajorVersion = 1;
                    }
                }
            }
            // When no interface resolves the channel, this throws and the stored protocols stay as
            // they were.
            if (channelInfo == null)
            {
                throw new RuntimeFrameException(this, "Unable to resolve the code of the callback implementation.");
            }
            // Protocols come from whichever interface matched, so they always agree with the
            // version just recorded.
            channelNodeData.SupportedProtocols = channelInfo.SupportedProtocols;
        }
    }
}
