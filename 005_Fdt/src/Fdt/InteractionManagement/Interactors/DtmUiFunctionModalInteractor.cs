/*
 * Exposes IDtmUiFunctionModal for a wrapped object, passing every member through an interactor
 * from InfrastructureService. Property interactors serve the two get/set properties, async call
 * interactors serve the Init and Close Begin/End pairs, and synchronous ones serve CreateControl
 * and ControlLoaded. Each Begin method returns its async call interactor as the IAsyncResult. The
 * matching End method turns that handle back into the interactor with CheckAsyncResult, completes
 * the wrapped End call through it, and then disposes it. Unlike the role-access interactors, it
 * derives from RootInteractor.
 */
using System;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.ProcessImage;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.InteractionManagement.Utilities;

namespace Fdt.InteractionManagement.Interactors
{
    internal class DtmUiFunctionModalInteractor : RootInteractor<IDtmUiFunctionModal>, IDtmUiFunctionModal
    {
        public String DtmSystemGuiLabel
        {
            get
            {
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return methodInteractor.PropertyGet
                    (
                        "DtmSystemGuiLabel",
                        () => WrappedObject.DtmSystemGuiLabel
                    );
            }

            set
            {
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);
                // The wrapped setter runs only when PropertySet invokes the lambda, with the
                // newValue it hands over; value is passed alongside rather than captured.
                methodInteractor.PropertySet
                    (
                        "DtmSystemGuiLabel",
                        (String newValue) =>
                        {
                            WrappedObject.DtmSystemGuiLabel = newValue;
                        },
                        value
                    );
            }
        }

        public TraceEventType TraceLevel
        {
            get
            {
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);

                return methodInteractor.PropertyGet
                    (
                        "TraceLevel",
                        () => WrappedObject.TraceLevel
                    );

            }

            set
            {
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);

                methodInteractor.PropertySet
                    (
                        "TraceLevel",
                        (TraceEventType newValue) =>
                        {
                            WrappedObject.TraceLevel = newValue;
                        },
                        value
                    );
            }

        }

        public IAsyncResult BeginInit(string dtmRootPath, int functionId, string initData, TypeInfo dtmTypeInfo, IDtmUiMessaging dtmUiMessaging, UserInfo userInfo, IFrame frame, CloseMeRequestHandler closeMeRequestCallback, Guid invokeId, bool showIdentificationArea, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // Message types are loaded synchronously, before the async call is started, with
            // dtmRootPath passed along. With a null dtmUiMessaging this step is skipped, and the
            // null is still forwarded to the wrapped BeginInit.
            if (dtmUiMessaging != null)
            {
                MessageTypeLoader.LoadMessageTypes(dtmUiMessaging.UiMessageTypes, MessageTypeLoader.LoadingCategory.DtmUi, dtmRootPath);
            }

            // progress, callback and asyncState go both into the interactor's creation and again
            // into BeginXyzPa below.
            IAsyncCallInteractor methodInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);

            // The explicit type arguments spell out BeginInit's ten leading parameter types for
            // the BeginMethodPa delegate. The values follow in BeginInit's own order, then
            // progress, callback and asyncState.
            methodInteractor.BeginXyzPa<string, int, string, TypeInfo, IDtmUiMessaging, UserInfo, IFrame, CloseMeRequestHandler, Guid, bool>
            (
                new BeginMethodPa<string, int, string, TypeInfo, IDtmUiMessaging, UserInfo, IFrame, CloseMeRequestHandler, Guid, bool>(WrappedObject.BeginInit),
                dtmRootPath,
                functionId,
                initData,
                dtmTypeInfo,
                dtmUiMessaging,
                userInfo,
                frame,
                closeMeRequestCallback,
                invokeId,
                showIdentificationArea,
                progress,
                callback,
                asyncState
            );
            // The return of BeginXyzPa is not used; the interactor itself is the IAsyncResult the
            // caller gets and must pass to EndInit.
            return methodInteractor;
        }

        public void EndInit(IAsyncResult asyncResult)
        {
            // CheckAsyncResult yields the IAsyncCallInteractor for a handle returned by BeginInit,
            // which EndXyz then uses to finish the wrapped call.
            IAsyncCallInteractor methodInteractor = CheckAsyncResult(asyncResult);

            methodInteractor.EndXyz(WrappedObject.EndInit);

            methodInteractor.Dispose();
        }

        public IAsyncResult BeginClose(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            IAsyncCallInteractor methodInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);

            methodInteractor.BeginXyzPa
            (
                WrappedObject.BeginClose,
                progress,
                callback,
                asyncState
            );
            return methodInteractor;
        }

        public FunctionResult EndClose(IAsyncResult asyncResult)
        {
            IAsyncCallInteractor methodInteractor = CheckAsyncResult(asyncResult);

            // The result is held in a local before Dispose, so it is still returned after the
            // interactor is released.
            FunctionResult returnValue = methodInteractor.EndXyz<FunctionResult>(WrappedObject.EndClose);

            methodInteractor.Dispose();

            return returnValue;
        }

        public object CreateControl()
        {
            ISynchronousCallInteractor methodInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);

            // The control comes back as a plain object; this layer does not inspect its type.
            return methodInteractor.MethodCall<object>(WrappedObject.CreateControl);
        }

        public void ControlLoaded()
        {
            ISynchronousCallInteractor methodInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);

            methodInteractor.MethodCall(WrappedObject.ControlLoaded);
        }

        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
