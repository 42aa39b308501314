using System;
using System.Windows.Input;
using System.Windows.Interop;

namespace Fdt.ClrExtension.Common.HostProcess
{
    /// <summary>
    /// The keyboard input site of a client window's HwndSource: when tabbing runs past the last
    /// control of the hosted content it raises TabbingFinished instead of wrapping inside it.
    /// </summary>
    internal class InputSite : IKeyboardInputSite
    {
        private IKeyboardInputSink _sink;

        public InputSite(IKeyboardInputSink sink)
        {
            _sink = sink;
        }

        public event Action TabbingFinished;

        public IKeyboardInputSink Sink
        {
            get { return _sink; }
        }

        public void Unregister()
        {
            _sink = null;
        }

        public bool OnNoMoreTabStops(TraversalRequest request)
        {
            if (TabbingFinished != null)
            {
                TabbingFinished();
                return true;
            }

            return false;
        }
    }
}
