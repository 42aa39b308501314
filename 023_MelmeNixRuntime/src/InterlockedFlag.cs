using System.Threading;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A flag that one thread at a time can set; keeps an operation from running twice at once.
    /// </summary>
    public sealed class InterlockedFlag
    {
        private int isSet;

        /// <summary>Sets the flag and returns whether it was set already.</summary>
        public bool CheckAndSet()
        {
            return Interlocked.Exchange(ref isSet, 1) != 0;
        }

        public void Reset()
        {
            Interlocked.Exchange(ref isSet, 0);
        }
    }
}
