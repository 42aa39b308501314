/*
 * Forwards IReporting to the wrapped object. Report generation runs as a begin, cancel and end
 * sequence through an async call interactor with progress, and the Reports property is read
 * through a property interactor so that the access is logged.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Dtm;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts IReporting.
    /// </summary>
    internal class ReportingInteractor : Interactor<IReporting>, IReporting
    {
        public IAsyncResult BeginGenerateReport(int type, Uri path, ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progressCallback, callback, asyncState);
            // type and path fill the two-argument BeginXyzPa overload, and progress, callback and
            // state follow them.
            asyncCallInteractor.BeginXyzPa(WrappedObject.BeginGenerateReport, type, path, progressCallback, callback, asyncState);
            return asyncCallInteractor;
        }

        public void CancelGenerateReport(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.CancelXyz(WrappedObject.CancelGenerateReport);
        }

        public string EndGenerateReport(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            string result = asyncCallInteractor.EndXyz(WrappedObject.EndGenerateReport);
            // The interactor is disposed after the report string has been read from it.
            asyncCallInteractor.Dispose();
            return result;
        }

        public Fdt.Dtm.Reporting.ReportInfo Reports
        {
            get
            {
                // A new property interactor is created for each read; the string "Reports" is only
                // the name written to the log.
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("Reports", () => WrappedObject.Reports);
            }
        }

        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
