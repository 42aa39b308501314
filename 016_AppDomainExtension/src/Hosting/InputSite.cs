/*
 * A keyboard input site whose sink is the given HwndSource. When tab stops run out, it raises
 * TabbingFinished and reports the traversal as handled; Unregister does nothing.
 */
using System;
using System.Windows.Input;
using System.Windows.Interop;

namespace AppDomainExtension.Hosting
{
    internal class InputSite : IKeyboardInputSite
    {
        private readonly HwndSource _hwndSource;

        public InputSite(HwndSource hwndSource)
        {
            _hwndSource = hwndSource;
        }

        public IKeyboardInputSink Sink
        {
            get
            {
                return _hwndSource;
            }
        }

        public event Action TabbingFinished = () => { }; // dummy handler to skip null checks

        public bool OnNoMoreTabStops(TraversalRequest request)
        {
            TabbingFinished();
            return true;
        }

        public void Unregister()
        {
        }
    }
}
