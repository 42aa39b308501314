/*
 * Answers FDT 1 bulk data path requests. It resolves a folder through the bulk data manager
 * obtained once in the constructor and returns that folder with a trailing backslash. Both methods
 * log any exception as an error and return an empty string instead of throwing.
 */
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using System;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    internal class Fdt1DtmBulkdataManager : BaseAspectsFdt1, Ralronex.Fdt100.IFdtBulkData
    {
        private IDtmBulkDataManager m_BulkdataManager;

        public Fdt1DtmBulkdataManager(IBaseAspects aspects) : base(aspects) 
        {
            // Resolved at construction, so later path requests reuse this one manager.
            m_BulkdataManager = this.IocContainer.Resolve<IDtmBulkDataManager>(true);
        }

        string Ralronex.Fdt100.IFdtBulkData.GetInstanceRelatedPath(string instanceID)
        {
            try
            {
                string path = m_BulkdataManager.GetAbsolutePath(instanceID);
                return m_BulkdataManager.GetPathWithEndingBackSlash(path);
            }
            catch (Exception ex)
            {
                this.LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMBulkdataManager001, ex);
            }

            return string.Empty;
        }

        string Ralronex.Fdt100.IFdtBulkData.GetProjectRelatedPath(string dtmLocation)
        {
            try
            {
                IDTMListItem instance = this.IocContainer.Resolve<IDtmRuntimeProject>(true).RuntimeDtmList[dtmLocation];
                // The folder is keyed by the DTM's ProgId, not by dtmLocation. An item that is not
                // an FDT 1 list item fails the cast and ends in the empty-string return.
                string path = m_BulkdataManager.GetAbsolutePath(((IDtmRuntimeListItemFdt1)instance).DtmProgId);
                path = m_BulkdataManager.GetPathWithEndingBackSlash(path);
                return path;
            }
            catch (Exception ex)
            {
                this.LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMBulkdataManager002, ex);
            }

            return string.Empty;
        }
    }
}
