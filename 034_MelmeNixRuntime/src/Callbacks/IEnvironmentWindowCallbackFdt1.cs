namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// Window callback that also handles a close request coming from the DTM.
    /// </summary>
    public interface IEnvironmentWindowCallbackFdt1 : IEnvironmentWindowCallback
    {
        /// <summary>
        /// The DTM wants to close its window (e.g. in case the user pressed the Close button of his control's window) 
        /// </summary>
        /// <param name="forced">false, when the the Cancel button of the FDT2.0 GUI is clicked; true, if the DTM requests closing</param>
        /// <param name="callPrepareToRelease">if true DTM wants to still call PrepareToRelease it's Close button of his control's window</param>
        void CloseRequest(bool forced, bool callPrepareToRelease);
    }
}
