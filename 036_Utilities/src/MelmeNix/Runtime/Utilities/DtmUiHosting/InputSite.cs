/*
 * Gives an HwndSource a keyboard input site, so that when tab navigation inside the source runs
 * past its last stop, the site raises TabbingFinished and the owner can move focus elsewhere.
 * Handlers are added and removed with lock-free compare-exchange loops.
 */
using System;
using System.Windows.Input;
using System.Windows.Interop;

namespace MelmeNix.Runtime.Utilities.DtmUiHosting
{
    public class InputSite : IKeyboardInputSite
    {
        readonly HwndSource _hw;
        /// <summary>
        /// Starts as a no-op delegate, so OnNoMoreTabStops can invoke it without a null check.
        /// </summary>
        private Action _tabbingFinished = () => { };

        public InputSite(HwndSource hwndSource)
        {
            _hw = hwndSource;
        }

        public IKeyboardInputSink Sink
        {
            get { return _hw; }
        }

        public bool OnNoMoreTabStops(TraversalRequest request)
        {
            _tabbingFinished(); 
            // Returning true reports the tab request as handled by this site.
            return true;
        }

        public event Action TabbingFinished
        {
            add
            {
                Action action;
                Action oldEvent = _tabbingFinished;
                do
                {
                    action = oldEvent;
                    Action newEvent = (Action)Delegate.Combine(action, value);
                    // If another thread replaced the delegate since it was read, CompareExchange
                    // returns that newer value and the loop retries with it.
                    oldEvent = System.Threading.Interlocked.CompareExchange
                        (ref _tabbingFinished, newEvent, action);
                }
                while (oldEvent != action);
            }
            remove
            {
                Action action;
                Action oldEvent = _tabbingFinished;
                do
                {
                    action = oldEvent;
                    Action newEvent = (Action)Delegate.Remove(action, value);
                    oldEvent = System.Threading.Interlocked.CompareExchange(
                        ref _tabbingFinished, newEvent, action);
                }
                while (oldEvent != action);
            }
        }

        public void Unregister()
        { }
    }
}
