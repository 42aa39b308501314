// Stand-in FDT 2 DTM: the functions (IFunction, ICommandFunction) of the stand-in device DTM.
using System;
using System.Collections.Generic;
using System.Globalization;
using Fdt;
using Fdt.Dtm.Functions;

namespace SimDtmFdt2
{
    /// <summary>
    /// Function 1, "Parameters", opens the DTM's user interface (<see cref="SimUiFunction"/>);
    /// function 2, "Load factory values", a command, sets the DTM's parameters to the factory
    /// values of the device type; its result is the number of parameters set. Other ids are refused.
    /// </summary>
    public sealed class SimFunctions : IFunction, ICommandFunction
    {
        public const int ParameterUiFunctionId = 1;
        public const int LoadFactoryValuesFunctionId = 2;

        private readonly SimDtm _dtm;

        public SimFunctions(SimDtm dtm)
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
                    FunctionItems = new FdtList<FunctionItem>
                    {
                        new UiFunction { FunctionId = ParameterUiFunctionId, Label = "Parameters", Enabled = true, ApplicationId = Fdt.Dtm.Functions.ApplicationId.OfflineParameterize },
                        new CommandFunction { FunctionId = LoadFactoryValuesFunctionId, Label = "Load factory values", Enabled = true }
                    },
                    DefaultFunctionId = ParameterUiFunctionId
                };
            }
        }

        public IAsyncResult BeginExecute(int functionId, FdtList<FunctionArgument> parameters, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<FunctionResult>.Start(
                operation =>
                {
                    if (functionId != LoadFactoryValuesFunctionId)
                    {
                        throw new FdtInvalidValueException("Unknown function " + functionId + ".");
                    }
                    var factory = new SimParameterStore();
                    var values = new Dictionary<string, string>();
                    foreach (var id in factory.Ids)
                    {
                        values[id] = factory.Get(id);
                    }
                    _dtm.Data.SetAll(values);
                    return new FunctionResult { ResultParameters = new FdtList<FunctionArgument> { new FunctionArgument(functionId, values.Count.ToString(CultureInfo.InvariantCulture)) } };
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
