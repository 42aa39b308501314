/*
 * Lets another application domain start, cancel and finish report generation on a wrapped
 * IReporting object, and read its list of reports. Begin registers the real IAsyncResult with the
 * base class and returns a carrier. The caller passes that carrier back to CancelGenerateReport or
 * EndGenerateReport. Values coming out of the object are wrapped with ParameterCarrierFactory
 * before they are returned.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization;
using AppDomainExtension.Carriers.AbortCallback;
using AppDomainExtension.Carriers.AsyncCallback;
using AppDomainExtension.Carriers.AsyncResult;
using AppDomainExtension.Carriers.CancelEvent;
using AppDomainExtension.Carriers.CloseMeRequest;
using AppDomainExtension.Carriers.FdtProgress;
using AppDomainExtension.Carriers.Parameter;
using AppDomainExtension.Carriers.SubscriptionCallback;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.Comparison;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.Frame.AuditTrail;
using Fdt.Frame.Storage;
using Fdt.Frame.Ui;
using AppDomainExtension.LifetimeWrapper;
using AppDomainExtension.Marshaller;

namespace AppDomainExtension
{
    /// <summary>
    /// Offers an object's IReporting across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class ReportingMarshaller : MarshallerBase<IReporting>, IReportingRemoteable
    {
        internal ReportingMarshaller(IReporting realObject)
            : base(realObject)
        {
        }

        /// <summary>
        /// The int type and the Uri path go through unchanged. Only the progress and completion
        /// callbacks are rewrapped, and a null progress holder stays null.
        /// </summary>
        public CalleAsyncResultCarrier BeginGenerateReport(int type, Uri path, CallerFdtProgressCallbackHolder progressCallback, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginGenerateReport(type, path, progressCallback == null ? null : new CalleFdtProgressCallbackHolder(progressCallback).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            // Marked ready only once the carrier exists, so this must stay after AddAsyncResult.
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelGenerateReport(CalleAsyncResultCarrier asyncResult)
        {
            // Looks the result up with false, where EndGenerateReport passes true.
            RealObject.CancelGenerateReport(GetAsyncResult(asyncResult, false));
        }

        public string EndGenerateReport(CalleAsyncResultCarrier asyncResult)
        {
            // The report string from the real object is returned directly, without a carrier.
            return RealObject.EndGenerateReport(GetAsyncResult(asyncResult, true));
        }

        public ParameterCarrier<Fdt.Dtm.Reporting.ReportInfo> Reports
        {
            get
            {
                // Read fresh from the wrapped object on each get, and a new carrier is created
                // every time.
                var value = RealObject.Reports;
                return ParameterCarrierFactory.Create(value);
            }
        }
    }
}
