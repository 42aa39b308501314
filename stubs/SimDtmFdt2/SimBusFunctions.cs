// Stand-in FDT 2 DTM: the functions (IFunction, ICommandFunction) of the stand-in communication DTM.
using System;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm.Functions;

namespace SimDtmFdt2
{
    /// <summary>
    /// Function 1, "Add device", a command: has the frame add a device DTM of the stand-in device
    /// type below the SimBus channel, after the last child there; its result is the new DTM's
    /// system tag. Other ids are refused.
    /// </summary>
    public sealed class SimBusFunctions : IFunction, ICommandFunction
    {
        public const int AddDeviceFunctionId = 1;

        private readonly SimBusDtm _dtm;

        public SimBusFunctions(SimBusDtm dtm)
        {
            _dtm = dtm;
        }

        public event FunctionsChangedEventHandler FunctionsChanged;

        public FunctionInfo FunctionInfo
        {
            get
            {
                return new FunctionInfo
                {
                    FunctionItems = new FdtList<FunctionItem> { new CommandFunction { FunctionId = AddDeviceFunctionId, Label = "Add device", Enabled = true } }
                };
            }
        }

        public IAsyncResult BeginExecute(int functionId, FdtList<FunctionArgument> parameters, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<FunctionResult>.Start(
                operation =>
                {
                    if (functionId != AddDeviceFunctionId)
                    {
                        throw new FdtInvalidValueException("Unknown function " + functionId + ".");
                    }
                    var children = _dtm.Channel.Children;
                    var predecessor = children.Count == 0 ? Guid.Empty : children[children.Count - 1];
                    var topology = _dtm.Frame.Topology;
                    var child = topology.EndAddChild(topology.BeginAddChild(SimDtmInfoBuilder.CreateDeviceType(), new ChannelReference(_dtm.DtmSystemTag, SimBusChannel.ChannelId), predecessor, null, null));
                    return new FunctionResult { ResultParameters = new FdtList<FunctionArgument> { new FunctionArgument(functionId, child.ToString()) } };
                },
                callback,
                asyncState);
        }

        public void CancelExecute(IAsyncResult asyncResult)
        {
            SimAsyncResult<FunctionResult>.Cancel(asyncResult);
        }

        public FunctionResult EndExecute(IAsyncResult asyncResult)
        {
            return SimAsyncResult<FunctionResult>.End(asyncResult);
        }
    }
}
