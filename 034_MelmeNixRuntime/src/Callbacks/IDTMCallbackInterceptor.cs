/*
 * Takes a state machine manipulator, and maps a DTM id and container to an environment container.
 */
using Ralronex.Fdt100;

namespace MelmeNix.Runtime.Callbacks
{
    public interface IDTMCallbackInterceptor
    {
        void SetStatemachine(IDTMStatemachineManipulator stateMachineManipulator);
        IFdtContainer GetEnvironment(string dtmId, IFdtContainer fdtContainer);
    }
}
