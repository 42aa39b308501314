using Fdt.Dtm.Functions;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Outcome of closing a user interface of an FDT 3 DTM.
    /// </summary>
    public class CloseJobResultFdt3
    {
        public enum CloseResult
        {
            None,
            Success,
            Cancel,
            UserAborted,
            CannotCloseUi,
            RuntimeError
        }

        public CloseResult Result { get; set; }

        /// <summary>The result the user interface function closed with.</summary>
        public FunctionResult FunctionResult { get; set; }

        /// <summary>A text about why the user interface was not closed.</summary>
        public string Info { get; set; }

        /// <summary>True when the frame window that hosts the user interface is to be closed.</summary>
        public bool CloseHost { get; set; }
    }
}
