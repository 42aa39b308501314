// Stand-in FDT 1.2 DTMs: the parameter user interface (ActiveX control of an FDT 1.2 device DTM) of the device DTM.
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Ralronex.Fdt100;

namespace SimDtmFdt1
{
    /// <summary>
    /// The control that the device DTM names for its parameter function (IDtmActiveXInformation); the runtime creates it
    /// by its ProgID and initialises it with the DTM (IDtmActiveXControl.Init). Its grid lists the DTM's parameters and
    /// sets a value the user edits in the DTM's store (the tag only the frame sets); values the DTM reads from the device
    /// show there too. Released (PrepareToRelease), it tells the DTM's container that it has closed.
    /// </summary>
    [ComVisible(true)]
    [ProgId(ProgIdName)]
    [Guid("5E1B0501-7A3C-4D2B-9F61-51D0B0500030")]
    public class SimDeviceFdt1Ui : UserControl, IDtmActiveXControl
    {
        public const string ProgIdName = "SimDtmFdt1.DeviceUi";

        private readonly DataGridView grid = new DataGridView { Dock = DockStyle.Fill, AllowUserToAddRows = false, AllowUserToDeleteRows = false, RowHeadersVisible = false };
        private SimFdt1Dtm dtm;
        private string invokeId;

        public SimDeviceFdt1Ui()
        {
            Size = new System.Drawing.Size(400, 250);
            grid.Columns.Add("Parameter", "Parameter");
            grid.Columns.Add("Value", "Value");
            grid.Columns[0].ReadOnly = true;
            grid.CellValueChanged += (sender, e) =>
            {
                var id = e.RowIndex < 0 || e.ColumnIndex != 1 || dtm == null ? null : (string)grid.Rows[e.RowIndex].Cells[0].Value;
                if (id != null)
                {
                    dtm.Set(id, Convert.ToString(grid.Rows[e.RowIndex].Cells[1].Value));
                }
            };
            Controls.Add(grid);
        }

        public bool Init(string invokeId, string functionCall, IDtm dtm)
        {
            this.dtm = dtm as SimFdt1Dtm;
            this.invokeId = invokeId;
            if (this.dtm == null)
            {
                return false;
            }
            foreach (var parameter in this.dtm.Parameters)
            {
                grid.Rows[grid.Rows.Add(parameter.Key, parameter.Value)].ReadOnly = parameter.Key == "Tag";
            }
            this.dtm.Changed += Changed;
            return true;
        }

        public bool PrepareToRelease()
        {
            var closed = dtm;
            dtm = null;
            if (closed != null)
            {
                closed.Changed -= Changed;
                closed.OnUserInterfaceClosed(invokeId);
            }
            return true;
        }

        /// <summary>A value the DTM has changed (read from the device, set by a function) shows in its row.</summary>
        private void Changed(string id)
        {
            var current = dtm;
            if (current == null || !grid.IsHandleCreated)
            {
                return;
            }
            grid.BeginInvoke((MethodInvoker)(() =>
            {
                foreach (var row in grid.Rows.Cast<DataGridViewRow>().Where(r => (string)r.Cells[0].Value == id))
                {
                    row.Cells[1].Value = current.Get(id);
                }
            }));
        }
    }
}
