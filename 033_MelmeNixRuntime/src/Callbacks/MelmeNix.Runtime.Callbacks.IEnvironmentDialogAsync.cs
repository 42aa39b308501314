/*
 * Asynchronous dialog contract: adds window-handle hosting and a modal show that reports closing
 * through a callback.
 */
using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <version>
    /// FDT-Version: 6.0 or later.
    /// </version>
    public interface IEnvironmentDialogAsync : IEnvironmentWindow, IEnvironmentDtmUiHostRemote, IEnvironmentDtmUiHostWpf, IEnvironmentDtmUiHostAsync
    {
        void ShowModalAsync(Action modalDialogClosedCallback);
    }
}
