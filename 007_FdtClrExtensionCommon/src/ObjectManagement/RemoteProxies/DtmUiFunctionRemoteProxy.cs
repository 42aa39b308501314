/*
 * Forwards the common IDtmUiFunction members to a remote UI function, all by member name through
 * the RootRemoteProxy helpers. It has two read-write properties, the GUI label and the trace
 * level, and two Begin/End pairs, one for init and one for close. Of the End calls, only EndClose
 * returns a value, a FunctionResult.
 */
using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.ClrExtension.Common.Messages;
namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    class DtmUiFunctionRemoteProxy : RootRemoteProxy, IDtmUiFunction
    {
        public DtmUiFunctionRemoteProxy(ObjectReference objectReference, 
            IManagedObjectTable managedObjectTable, 
            IGenericInvocation remoteInvocation):base(objectReference, 
            managedObjectTable, 
            remoteInvocation)
        {
        }

        #region IDtmUiFunction Members

        /// <summary>
        /// Uses the same remote names as the DTM proxy's properties, but the request goes to this
        /// UI function's remote object.
        /// </summary>
        string IDtmUiFunction.DtmSystemGuiLabel
        {
            get { return InvokePropertyGet<string>("DtmSystemGuiLabel"); }
            set { InvokePropertySet("DtmSystemGuiLabel", value); }
        }

        TraceEventType IDtmUiFunction.TraceLevel
        {
            get { return InvokePropertyGet<TraceEventType>("TraceLevel"); }
            set { InvokePropertySet("TraceLevel", value); }
        }

        /// <summary>
        /// All thirteen arguments are passed through in interface order, including the frame, the
        /// CloseMeRequestHandler delegate and the progress and completion callbacks. The
        /// IAsyncResult returned is what EndInit expects.
        /// </summary>
        IAsyncResult IDtmUiFunction.BeginInit(string dtmRootPath,
            int functionId,
            string initData, 
            TypeInfo dtmTypeInfo, 
            IDtmUiMessaging dtmUiMessaging, UserInfo userInfo,
            IFrame frame, CloseMeRequestHandler closeMeRequestCallback, 
            Guid invokeId, 
            bool showIdentificationArea, 
            ProgressCallback progress, 
            AsyncCallback callback, 
            object asyncState)
        {
            return InvokeBeginAsyncMethod("BeginInit", 
                dtmRootPath,
                functionId,
                initData, 
                dtmTypeInfo, 
                dtmUiMessaging, userInfo, 
                frame,
                closeMeRequestCallback, 
                invokeId,
                showIdentificationArea,
                progress, 
                callback, 
                asyncState);
        }

        void IDtmUiFunction.EndInit(IAsyncResult asyncResult)
        {
            InvokeEndAsyncMethodVoid("EndInit", asyncResult);
        }

        IAsyncResult IDtmUiFunction.BeginClose(ProgressCallback progress, 
            AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod("BeginClose", progress, callback, asyncState);
        }

        /// <summary>
        /// Unlike EndInit, this End call returns a value, typed as FunctionResult through the
        /// generic helper.
        /// </summary>
        FunctionResult IDtmUiFunction.EndClose(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<FunctionResult>("EndClose", asyncResult);
        }

        #endregion
    }
}
