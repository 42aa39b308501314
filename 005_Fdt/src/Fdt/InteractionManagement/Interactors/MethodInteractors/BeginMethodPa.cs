using System;

namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    /// <summary>
    /// A Begin method with ten arguments followed by progress, callback and state, such as
    /// IDtmUiFunction.BeginInit.
    /// </summary>
    internal delegate IAsyncResult BeginMethodPa<in TArg1, in TArg2, in TArg3, in TArg4, in TArg5, in TArg6, in TArg7, in TArg8, in TArg9, in TArg10>(
        TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5, TArg6 arg6, TArg7 arg7, TArg8 arg8, TArg9 arg9, TArg10 arg10,
        ProgressCallback progress, AsyncCallback callback, object asyncState);
}
