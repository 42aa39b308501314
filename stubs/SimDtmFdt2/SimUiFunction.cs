// Stand-in FDT 2 DTM: the user interface function (IDtmUiControlFunction) of the stand-in DTM.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using Fdt.Frame;

namespace SimDtmFdt2
{
    /// <summary>
    /// The parameter view of the simulated transmitter: its control lists the parameters of the
    /// DTM (the one whose active type the frame hands to the function: in process the DTM's own
    /// object) and sets a value the user edits in the DTM's data; values the DTM reads from the
    /// device show there too.
    /// A non-modal function (shown in a window of the frame) that offers no actions of its own.
    /// </summary>
    public sealed class SimUiFunction : IDtmUiFunctionNonModal
    {
        private TypeInfo _dtmTypeInfo;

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
                    _dtmTypeInfo = dtmTypeInfo;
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
            var grid = new DataGridView { Width = 300, Height = 200, AllowUserToAddRows = false, AllowUserToDeleteRows = false, RowHeadersVisible = false };
            grid.Columns.Add("Parameter", "Parameter");
            grid.Columns.Add("Value", "Value");
            grid.Columns[0].ReadOnly = true;
            var dtm = SimDtm.Instances.FirstOrDefault(d => ReferenceEquals(d.ActiveType, _dtmTypeInfo));
            if (dtm == null)
            {
                return grid;
            }
            foreach (var id in dtm.Data.Ids)
            {
                grid.Rows.Add(id, dtm.Data.Get(id));
            }
            grid.CellValueChanged += (sender, e) =>
            {
                var id = e.RowIndex < 0 || e.ColumnIndex != 1 ? null : (string)grid.Rows[e.RowIndex].Cells[0].Value;
                var value = id == null ? null : Convert.ToString(grid.Rows[e.RowIndex].Cells[1].Value);
                if (id != null && dtm.Data.Get(id) != value)
                {
                    dtm.Data.Set(id, value);
                }
            };
            Action<IList<string>> changed = ids =>
            {
                if (!grid.IsHandleCreated)
                {
                    return;
                }
                grid.BeginInvoke((MethodInvoker)(() =>
                {
                    foreach (DataGridViewRow row in grid.Rows)
                    {
                        var value = dtm.Data.Get((string)row.Cells[0].Value);
                        if (Convert.ToString(row.Cells[1].Value) != value)
                        {
                            row.Cells[1].Value = value;
                        }
                    }
                }));
            };
            dtm.Data.Changed += changed;
            grid.Disposed += (sender, e) => dtm.Data.Changed -= changed;
            return grid;
        }

        public void ControlLoaded()
        {
        }
    }
}
