/*
 * Event signature raised with arguments describing a change of active state.
 */
namespace MelmeNix.Runtime.FdtInterop
{
    delegate void ActiveStateChangedEvent(object sender, ActiveStateChangedArguments args);
}
