using System.Diagnostics;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// A value together with the time (high-resolution timer ticks) it was last set, so that a cache can tell
    /// whether it is older than its source.
    /// </summary>
    internal class WithTimestamp<T>
    {
        private T value;

        public WithTimestamp(T value)
        {
            this.value = value;
            Timestamp = Stopwatch.GetTimestamp();
        }

        public long Timestamp { get; private set; }

        /// <summary>Setting the value stamps it with the current time.</summary>
        public T Value
        {
            get { return value; }
            set { SetValueAndTimestamp(value, Stopwatch.GetTimestamp()); }
        }

        public void SetValueAndTimestamp(T newValue, long timestamp)
        {
            value = newValue;
            Timestamp = timestamp;
        }
    }
}
