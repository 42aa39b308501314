/*
 * Lets another component force a DTM's state machine into a given state.
 */
namespace MelmeNix.Runtime
{
    public interface IDTMStatemachineManipulator
    {
        void ManipulateStateTo(DTMStateMachineEnum state);
    }
}
