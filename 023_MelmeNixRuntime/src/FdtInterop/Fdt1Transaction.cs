namespace MelmeNix.Runtime.FdtInterop
{
    using MelmeNix.Runtime.Fdt2Runtime.Project;

    /// <summary>
    /// Holds no state; the constructor does nothing.
    /// </summary>
    internal class Fdt1Transaction
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="Fdt1Transaction"/> class.
        /// </summary>
        public Fdt1Transaction()
        {
        }
    }
}
