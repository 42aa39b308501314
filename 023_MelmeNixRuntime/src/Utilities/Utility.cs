using System;
using System.Drawing;
using System.IO;
using System.Linq;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Small helpers of the runtime.
    /// </summary>
    public static class Utility
    {
        /// <summary>
        /// Collects garbage and waits for finalizers, so that released DTMs (and their COM objects) are gone.
        /// </summary>
        public static void ForceGcAndWait()
        {
            GC.Collect();
            GC.WaitForPendingFinalizers();
            GC.Collect();
        }

        /// <summary>True when both arrays are null, or hold the same bytes.</summary>
        public static bool ByteArrayEquals(byte[] first, byte[] second)
        {
            if (ReferenceEquals(first, second))
            {
                return true;
            }

            if (first == null || second == null)
            {
                return false;
            }

            return first.SequenceEqual(second);
        }

        /// <summary>Loads an icon file; null when the file is missing or is no icon.</summary>
        public static Icon CreateIcon(string iconFileName)
        {
            if (string.IsNullOrEmpty(iconFileName) || !File.Exists(iconFileName))
            {
                return null;
            }

            try
            {
                return new Icon(iconFileName);
            }
            catch (ArgumentException)
            {
                return null;
            }
        }
    }
}
