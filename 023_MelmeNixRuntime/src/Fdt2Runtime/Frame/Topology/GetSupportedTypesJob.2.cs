/*
 * Runs device type identification for one catalog DTM entry and returns the types found;
 * FrameTopology.BeginGetSupportedTypes queues this job and EndGetSupportedTypes reads the result.
 * The base job first prepares a type provider from the DtmInfo. Device identities are then
 * gathered the FDT 2 way when the provider's FDT version equals the owner container's, and through
 * an FDT 1 callback inquiry otherwise. Results accumulate in the base job's deviceTypeList.
 * Failures are held until the result is fetched.
 */
using System;
using MelmeNix.Runtime.Fdt1Runtime.Project;
using MelmeNix.Runtime.Fdt2Runtime.Project;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Exceptions;
using Fdt.Dtm;
using Fdt.Frame;
using Fdt;
using MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.ComponentImplementation.IO;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using MelmeNix.Runtime.Resources;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>
    /// Represents a job to start the identification process of a DTM.
    /// </summary>
    internal class GetSupportedTypesJob : AsynchronousIdentificationJob
    {
        #region Fields
        private readonly DtmInfo _dtmInfo;
        private Exception _exceptionInWorkerThread;
        #endregion

        #region Con- / Destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="GetSupportedTypesJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="callerSystemTag">The system tag of the calling instance.</param>
        /// <param name="catalogProxy">The catalog proxy.</param>
        /// <param name="dtmInfo">The DTM info.</param>
        public GetSupportedTypesJob(
            BaseAspects baseAspects,
            Guid callerSystemTag,
            IDtmCatalogProxy catalogProxy,
            DtmInfo dtmInfo)
            : base(baseAspects, callerSystemTag)
        {
            _dtmInfo = dtmInfo;
        }

        #endregion

        #region Idenfication Process Implementation

        /// <summary>
        /// <see cref="AsynchronousDtmJob.ExecuteImpl"/>
        /// </summary>
        protected override void ExecuteImpl()
        {
            try
            {
                // Problems found during preparation are logged as warning events or as exception
                // events, according to the flag the base job passes.
                PrepareTypeIdentification(_dtmInfo,
                    (message, isWarning) =>
                        LogEvent(isWarning ? LogEventTypeEnum.warning : LogEventTypeEnum.exception, message)
                );

                // Without a type provider or a device type, no identification runs, and the result
                // is whatever deviceTypeList already holds.
                if (TypeProvider != null && TypeProvider.DeviceType != null)
                {
                    if (OwnerDtmContainer != null)
                    {
                        // Equal versions lead to FDT 2 identification. The early return keeps the
                        // FDT 1 inquiry from also running.
                        if (TypeProvider.SupportedFDTVersion.Equals(OwnerDtmContainer.FDTVersion))
                        {
                            IdentifyFdt2DeviceIdentities();
                            return;
                        }
                    }

                    // Reached when the versions differ or when there is no owner container.
                    InquireDeviceIdentityFromFdt1TypeUsingCallback();
                }
            }
            catch (Exception e)
            {
                // The exception is stored so that it is raised when the result is read.
                _exceptionInWorkerThread = e;
            }
        }

        #endregion

        #region Overrides

        /// <summary>
        /// <see cref="AsynchronousCallbackJob.GetResultImpl"/>
        /// </summary>
        protected override object GetResultImpl()
        {
            if (_exceptionInWorkerThread != null)
            {
                // The stored exception becomes the inner exception of the
                // FdtOperationFailedException thrown to the result reader.
                throw new FdtOperationFailedException(
                    RuntimeFrameResources.FdtOperationFailedExceptionIdentifyPerformedFailureDuringFindDeviceTypeInfo,
                    _exceptionInWorkerThread);
            }
            return deviceTypeList.GetValidList();
        }

        /// <summary>
        /// <see cref="AsynchronousCallbackJob.CleanupImpl"/>
        /// </summary>
        protected override void CleanupImpl()
        {
            base.CleanupImpl();
            _exceptionInWorkerThread = null;
        }
        #endregion
    }
}
