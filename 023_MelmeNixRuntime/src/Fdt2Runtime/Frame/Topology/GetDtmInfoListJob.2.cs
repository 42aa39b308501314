using System.Collections.Generic;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using Fdt.Dtm;
using Fdt;
using MelmeNix.Runtime.ComponentImplementation.IO;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>
    /// Represents a job to get the available device DTM information.
    /// </summary>
    internal class GetDtmInfoListJob : AsynchronousDtmJob
    {
        #region Fields

        private readonly IDtmCatalogProxy _catalogProxy;

        private readonly FdtList<DtmInfo> _dtmInfosList = new FdtList<DtmInfo>();

        #endregion

        #region Con- / Destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="GetDtmInfoListJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="catalogProxy">The catalog proxy.</param>
        public GetDtmInfoListJob(BaseAspects baseAspects, IDtmCatalogProxy catalogProxy)
            : base(baseAspects)
        {
            _catalogProxy = catalogProxy;
        }

        #endregion

        #region IAsynchronousDtmJob Implementation

        /// <summary>
        /// <see cref="AsynchronousDtmJob.ExecuteImpl"/>
        /// </summary>
        protected override void ExecuteImpl()
        {
            // Cleared first, so running the job again does not add the same entries a second time.
            _dtmInfosList.Clear();

            // Without a catalog info file, the result is an empty list and not an error.
            if (_catalogProxy.HasCatalogInfoFile)
            {
                FdtList<DtmInfo> dtmInfos = _catalogProxy.GetCatalogInfo();
                _dtmInfosList.AddRange(dtmInfos);
            }
        }

        /// <summary>
        /// <see cref="AsynchronousDtmJob.GetResultImpl"/>
        /// </summary>
        protected override object GetResultImpl()
        {
            return _dtmInfosList.GetValidList();
        }

        #endregion
    }
}
