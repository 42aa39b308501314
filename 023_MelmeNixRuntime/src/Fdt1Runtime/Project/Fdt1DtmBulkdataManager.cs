using FdtDTMRuntime;
using MelmeNix.Runtime;
using MelmeNix.Runtime.ComponentImplementation;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.Resources;
using System;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    /// <summary>
    /// Manages path operations for bulkdata in the FDT environment.
    /// </summary>
    internal class Fdt1DtmBulkdataManager : DtmBulkDataManager, Ralronex.Fdt100.IFdtBulkData
    {
        public Fdt1DtmBulkdataManager(BaseAspects baseAspects, FrameProject frameProject)
            : base (baseAspects, frameProject)
        {}
        
        #region IFdtBulkData Members
        /// <summary>
        /// Gets the path to the instance resources.
        /// </summary>
        /// <param name="systemTag">The identifier of the DTM item.</param>
        /// <returns>A path to the instance dependent resources.</returns>
        string Ralronex.Fdt100.IFdtBulkData.GetInstanceRelatedPath(string systemTag)
        {
            try
            {
                // Any failure is logged and becomes string.Empty, so the DTM never receives an
                // exception from this call.
                var absoluteInstancePath = GetAbsolutePath(systemTag);
                // A trailing backslash is added so the DTM can append file names directly.
                return GetPathWithEndingBackSlash(absoluteInstancePath);
            }
            catch (System.Exception exception)
            {
                LogEvent(LogEventTypeEnum.exception, MelmeNix.Runtime.Resources.DTMContainerResources.DTMBulkdataManager001, exception);
            }

            return string.Empty;
        }

        /// <summary>
        /// Gets the path to the DTM specific resources.
        /// </summary>
        /// <param name="systemTag">The identifier of the DTM item whose resources should be found.</param>
        /// <returns>A path to the DTM dependent resources.</returns>
        string Ralronex.Fdt100.IFdtBulkData.GetProjectRelatedPath(string systemTag)
        {
            try
            {
                // The project path is keyed by the DTM's ProgId, not its system tag, so all
                // instances of one DTM type share a folder. The cast fails, and is logged, if the
                // item is not an Fdt1DtmListItem.
                var item = (Fdt1DtmListItem)FrameProject.DTMs[systemTag];
                var absoluteProjectPath = GetAbsolutePath(item.DtmProgId);
                absoluteProjectPath = GetPathWithEndingBackSlash(absoluteProjectPath);

                return absoluteProjectPath;
            }
            catch (System.Exception exception)
            {
                LogEvent(LogEventTypeEnum.exception, MelmeNix.Runtime.Resources.DTMContainerResources.DTMBulkdataManager002, exception);
            }

            // Failures return string.Empty instead of null.
            return string.Empty;
        }
        #endregion
    }
}
