/*
 * Forwards one child DTM event to every parent of that child in the project topology, running as a
 * job on the dispatcher's callback queue.
 */
namespace MelmeNix.DtmRuntime.Actions {
    using System;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Properties;
    
    internal class ChildDtmEventJob : AsynchronousCallbackJob {
        private readonly ChildDtmEventArguments mChildDtmEventArguments;
        
        /// <summary>
        /// The child's system tag from the arguments is what the base job receives.
        /// </summary>
        public ChildDtmEventJob(IBaseAspects frameProject, ChildDtmEventArguments childDtmEventArguments) : 
                base(frameProject, childDtmEventArguments.ChildDtmSystemTag) {
            this.mChildDtmEventArguments = childDtmEventArguments;
        }
        
        protected override void ExecuteImpl() {
            try {
                IDtmRuntimeProject project = base.IocContainer.Resolve<IDtmRuntimeProject>(true);
                ITopologyNode childNode = this.GetChildNode(project, this.mChildDtmEventArguments.ChildDtmSystemTag);
                // A child missing from the topology ends the job without doing anything.
                if ((childNode == null)) {
                    return;
                }
                ITopologyNodeCollection parentNodes = childNode.ParentNodes;
                if ((parentNodes != null)) {
                    foreach (ITopologyNode node in parentNodes) {
                        // Parents are looked up in the project's DTM list by node id; entries that
                        // are not IDtmRuntimeListItem are skipped.
                        IDtmRuntimeListItem parentListItem = (project.DTMs[node.NodeID] as IDtmRuntimeListItem);
                        if ((parentListItem != null)) {
                            parentListItem.OnChildDtmEvent(this.mChildDtmEventArguments);
                        }
                    }
                }
            } catch (Exception exc) {
                // Any failure, including a failed resolve of the project, is logged as a warning
                // with the child's id, the argument text and the exception, and is not rethrown,
                // so the job thread ends normally.
                LogEvent logEvent = new LogEvent {
                    Type = LogEventTypeEnum.Warning, Source = InternalModuleInfo.ModuleName, DtmId = GuidConverter.GuidToString(this.mChildDtmEventArguments.ChildDtmSystemTag), Message = this.mChildDtmEventArguments.ToString(), Data = new object[] {exc}
                };
                this.LogEvent(logEvent);
            }
        }
        
        protected override void CleanupImpl() {
        }
        
        /// <summary>
        /// The job produces no value, so GetResult on the queue yields null.
        /// </summary>
        protected override object GetResultImpl() {
            return null;
        }
    }
}
