// Stand-in FDT 2 DTM: the user interface function (IDtmUiControlFunction) of the stand-in DTM.
using System;
using System.Windows.Forms;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using Fdt.Frame;

namespace SimDtmFdt2
{
    /// <summary>
    /// The online view of the simulated transmitter: its control lists the device's parameters.
    /// A non-modal function (shown in a window of the frame) that offers no actions of its own.
    /// </summary>
    public sealed class SimUiFunction : IDtmUiFunctionNonModal
    {
        public event DataSourceChangedHandler DataSourceChanged;

        public event ParametersSummaryStateChangedHandler ParametersSummaryStateChanged;

        public event ServiceModeActiveChangedHandler ServiceModeActiveChanged;

        public UiOperationMode OperationMode
        {
            get { return UiOperationMode.Modeless; }
        }

        public ParametersSummaryState CurrentParameterSummaryState
        {
            get { return ParametersSummaryState.Unchanged; }
        }

        public DataSource CurrentDataSource
        {
            get { return DataSource.Offline; }
        }

        public IApplicationSpecificActions CustomActions
        {
            get { return null; }
        }

        public IStandardActions StandardActions
        {
            get { return null; }
        }

        public int FunctionId { get; private set; }

        public string DtmSystemGuiLabel { get; set; }

        public TraceEventType TraceLevel { get; set; }

        public IAsyncResult BeginInit(string dtmRootPath, int functionId, string initData, TypeInfo dtmTypeInfo, IDtmUiMessaging dtmUiMessaging, UserInfo userInfo, IFrame frame, CloseMeRequestHandler closeMeRequestCallback, Guid invokeId, bool showIdentificationArea, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<object>.Start(
                operation =>
                {
                    FunctionId = functionId;
                    if (progress != null)
                    {
                        progress(new ProgressInfo(100), asyncState);
                    }
                    return null;
                },
                callback,
                asyncState);
        }

        public void EndInit(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.End(asyncResult);
        }

        public IAsyncResult BeginClose(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<FunctionResult>.Start(
                operation => new FunctionResult { ResultParameters = new FdtList<FunctionArgument> { new FunctionArgument(FunctionId, "Closed") } },
                callback,
                asyncState);
        }

        public FunctionResult EndClose(IAsyncResult asyncResult)
        {
            return SimAsyncResult<FunctionResult>.End(asyncResult);
        }

        public object CreateControl()
        {
            var list = new ListBox { Width = 300, Height = 200 };
            list.Items.Add(DtmSystemGuiLabel ?? "SimDtmFdt2");
            return list;
        }

        public void ControlLoaded()
        {
        }
    }
}
