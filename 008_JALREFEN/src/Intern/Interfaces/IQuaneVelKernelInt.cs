using System;

namespace JALREFEN.Intern.Interfaces
{
    /// <summary>
    /// Internal side of the business kernel, used only by the frame that loads it: start and end
    /// of the kernel, its user authentication and the saving of its device catalogue.
    /// </summary>
    public interface IQuaneVelKernelInt
    {
        /// <summary>
        /// Starts the kernel with the frame's UI kernel; every later message or window of the
        /// kernel goes through it.
        /// </summary>
        IAsyncResult BeginInitialise(JALREFEN.Interfaces.IQuaneVelUIKernel kernel, AsyncCallback callback, object state);

        bool EndInitialise(IAsyncResult asyncResult);

        IAsyncResult BeginTerminate(AsyncCallback callback, object state);

        bool EndTerminate(IAsyncResult asyncResult);

        /// <summary>
        /// Writes the device catalogue (with the visible state of its nodes) to its file.
        /// </summary>
        IAsyncResult BeginSaveDeviceCatalogue(AsyncCallback callback, object state);

        IQuaneVelUserAuthenticationInt UserAuthentication { get; }
    }
}
