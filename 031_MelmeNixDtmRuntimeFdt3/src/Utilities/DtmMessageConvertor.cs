using System;
using Fdt.Fits;

namespace MelmeNix.Runtime.Utilities.Fdt3.Ui
{
    /// <summary>
    /// Builds the answers the frame gives a web user interface in place of its DTM.
    /// </summary>
    internal static class DtmMessageConvertor
    {
        /// <summary>The JSON-RPC code of an error of the server (here: the DTM's operation failed).</summary>
        private const int OperationFailedCode = -32000;

        public static FdtFitsError BuildErrorOfOperationFailed(Exception exception)
        {
            return new FdtFitsError
            {
                code = OperationFailedCode,
                message = exception != null ? exception.Message : string.Empty
            };
        }
    }
}
