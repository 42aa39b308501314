namespace MelmeNix.DtmRuntime.Fdt2.Project
{
    using System;
    using Fdt;
    using Fdt.Dtm;
    using Fdt.Dtm.Functions;
    using Fdt.Dtm.Reporting;
    using MelmeNix.DtmRuntime.Fdt2.Resources;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Exceptions;
    using ApplicationId = Fdt.Dtm.Functions.ApplicationId;

    /// <summary>
    /// The DTM functions of the device proxy (the part of the class that this repository does not hold; its private
    /// helpers GetDefaultFunction, GetMandatoryFunctionArguments, ValidateFunctionArgumentsAndDescription and
    /// ExecuteFunction(DocumentFunction) are there). Written as the former copy in 023's Fdt2DtmProxy has them.
    /// </summary>
    internal partial class DtmProxyFdt2
    {
        /// <summary>
        /// Gets a <see cref="FunctionInfo"/> containing informations for UI functions of the DTM.
        /// </summary>
        public FunctionInfo DTMFunctions
        {
            get { return this.DtmContainer.FunctionInfo; }
        }

        public ReportInfo AvailableReports
        {
            get { return this.DtmContainer.AvailableReports; }
        }

        public bool ExecuteDefaultFunction()
        {
            var defaultFunction = this.GetDefaultFunction();
            if (defaultFunction == null)
            {
                return false;
            }

            var uiFunction = defaultFunction as UiFunction;
            if (uiFunction != null)
            {
                this.DtmContainer.ExecuteUiFunction(uiFunction);
                return true;
            }

            var commandFunction = defaultFunction as CommandFunction;
            if (commandFunction != null)
            {
                this.ExecuteCommandFunction(commandFunction, GetMandatoryFunctionArguments(commandFunction));
                return true;
            }

            return false;
        }

        public bool OpenGUI(ApplicationId applicationId)
        {
            var function = this.GetUiFunction(applicationId);
            if (function == null)
            {
                return false;
            }

            this.DtmContainer.ExecuteUiFunction(function);
            return true;
        }

        public bool OpenGUI(ApplicationId applicationId, bool modal)
        {
            var function = this.GetUiFunction(applicationId);
            if (function == null)
            {
                return false;
            }

            this.DtmContainer.ExecuteUiFunction(function, modal);
            return true;
        }

        /// <summary>
        /// Command functions run with their mandatory arguments filled with default values; document functions and
        /// command functions return Guid.Empty, UI functions the id the container assigns.
        /// </summary>
        public Guid ExecuteFunction(FunctionItem functionItem)
        {
            if (functionItem == null)
            {
                throw new ArgumentNullException("functionItem");
            }

            var retVal = Guid.Empty;

            if (functionItem is CommandFunction)
            {
                var commandFunction = (CommandFunction)functionItem;
                var arguments = GetMandatoryFunctionArguments(commandFunction);
                this.ExecuteCommandFunction(commandFunction, arguments);
            }
            else if (functionItem is DocumentFunction)
            {
                try
                {
                    this.ExecuteFunction((DocumentFunction)functionItem);
                }
                catch (Exception ex)
                {
                    throw new DTMException(this, this.DtmContainer.DtmId, "The requested  document could not be opened.", ex);
                }
            }
            else if (functionItem is UiFunction)
            {
                retVal = this.DtmContainer.ExecuteUiFunction((UiFunction)functionItem);
            }

            return retVal;
        }

        /// <summary>
        /// UI functions are validated against their Parameters list, command functions against their InputArguments.
        /// </summary>
        public void ExecuteCommandFunction(ExecutableFunction commandFunction, FdtList<FunctionArgument> functionArguments)
        {
            if (commandFunction == null)
            {
                throw new ArgumentNullException("commandFunction");
            }

            if (commandFunction is CommandFunction)
            {
                var function = (CommandFunction)commandFunction;
                ValidateFunctionArgumentsAndDescription(function.InputArguments, functionArguments);
                this.DtmContainer.ExecuteCommandFunction(function, functionArguments);
            }
            else if (commandFunction is UiFunction)
            {
                var uiCommandFunction = (UiFunction)commandFunction;
                ValidateFunctionArgumentsAndDescription(uiCommandFunction.Parameters, functionArguments);
                this.DtmContainer.ExecuteUiCommandFunction(uiCommandFunction, functionArguments);
            }
            else
            {
                throw new ArgumentException(DtmRuntimeFdt2Resources.ArgumentExceptionInvalidCommandFunction, "commandFunction");
            }
        }

        /// <summary>
        /// DTMExceptions are logged and rethrown unchanged; any other exception is wrapped with the DTMProxy029 message.
        /// </summary>
        public void GoOnline(ConnectMode connectMode, string parentNodeId)
        {
            try
            {
                this.DtmContainer.GoOnline(connectMode, parentNodeId);
            }
            catch (DTMException)
            {
                this.LogEvent(LogEventTypeEnum.FailureAudit, DtmRuntimeFdt2Resources.DTMProxy029);
                throw;
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, DtmRuntimeFdt2Resources.DTMProxy029, ex);
            }
        }

        /// <summary>
        /// Only the top-level items are searched: a UI function nested inside a group is not found by application id.
        /// </summary>
        private UiFunction GetUiFunction(ApplicationId applicationId)
        {
            var functionInfo = this.DTMFunctions;
            if (functionInfo == null)
            {
                return null;
            }

            foreach (var childFunction in functionInfo.FunctionItems)
            {
                var function = childFunction as UiFunction;
                if (function != null && function.ApplicationId != null && function.ApplicationId.Value == applicationId)
                {
                    return function;
                }
            }

            return null;
        }
    }
}
