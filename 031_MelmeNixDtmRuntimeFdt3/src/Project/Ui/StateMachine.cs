using System;
using System.Collections.Generic;

namespace MelmeNix.DtmRuntime.Ui
{
    /// <summary>
    /// A state with the transitions allowed from each state; a transition that was not added fails.
    /// </summary>
    internal class StateMachine<TState>
    {
        private readonly HashSet<KeyValuePair<TState, TState>> _transitions = new HashSet<KeyValuePair<TState, TState>>();
        private readonly object _lock = new object();

        public StateMachine(TState initialState)
        {
            State = initialState;
        }

        public TState State { get; private set; }

        public void Add(TState from, TState to)
        {
            _transitions.Add(new KeyValuePair<TState, TState>(from, to));
        }

        /// <summary>
        /// Moves to the given state.
        /// </summary>
        /// <exception cref="InvalidOperationException">The move from the current state is not allowed.</exception>
        public void Transient(TState to)
        {
            lock (_lock)
            {
                if (!_transitions.Contains(new KeyValuePair<TState, TState>(State, to)))
                {
                    throw new InvalidOperationException(string.Format(System.Globalization.CultureInfo.InvariantCulture, "The state cannot change from {0} to {1}.", State, to));
                }

                State = to;
            }
        }
    }
}
