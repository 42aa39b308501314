namespace JALREFEN.Intern.Interfaces
{
    /// <summary>
    /// Internal side of the UI kernel.
    /// </summary>
    public interface IQuaneVelUIKernelInt
    {
        /// <summary>
        /// Asks every window and add-in whether the UI kernel may be unloaded; false keeps it.
        /// </summary>
        bool PrepareUnload();
    }
}
