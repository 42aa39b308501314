namespace MelmeNix.DtmRuntime.Ui
{
    internal class StateMachine<TState>

    {
    }
}
