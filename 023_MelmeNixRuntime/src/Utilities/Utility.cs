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

        /// <summary>(FDT 2/3 runtimes) True when the program is a WPF application.</summary>
        public static bool IsWpfApplication
        {
            get
            {
                // Looked up by name: where WPF is missing (Mono) the answer is false, not a load error.
                Type application = Type.GetType("System.Windows.Application, PresentationFramework, Version=4.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35", false);
                return application != null && application.GetProperty("Current").GetValue(null, null) != null;
            }
        }

        /// <summary>(FDT 1/2/3 runtimes) Handles the window messages waiting for this thread (while it waits for a DTM).</summary>
        public static void HandleWindowsMessages()
        {
            System.Windows.Forms.Application.DoEvents();
        }

        /// <summary>(FDT 2/3 runtimes) A dictionary of key/value pairs (the first pair of a key counts).</summary>
        public static System.Collections.Generic.Dictionary<TKey, TValue> GetDictionary<TKey, TValue>(System.Collections.Generic.IEnumerable<System.Collections.Generic.KeyValuePair<TKey, TValue>> pairs)
        {
            var result = new System.Collections.Generic.Dictionary<TKey, TValue>();
            if (pairs != null)
            {
                foreach (var pair in pairs)
                {
                    if (pair.Key != null && !result.ContainsKey(pair.Key))
                    {
                        result.Add(pair.Key, pair.Value);
                    }
                }
            }

            return result;
        }

        /// <summary>(FDT 2/3 runtimes) Removes the containers of the listed DTM ids from the candidates for disposal.</summary>
        public static void ExcludeDtmsFromDisposal<T>(System.Collections.Generic.List<T> candidates, System.Collections.Generic.IEnumerable<string> dtmIds)
            where T : MelmeNix.DtmRuntime.IDtmContainer
        {
            if (candidates == null || dtmIds == null)
            {
                return;
            }

            var excluded = new System.Collections.Generic.HashSet<string>(dtmIds.Where(id => id != null), StringComparer.OrdinalIgnoreCase);
            candidates.RemoveAll(container => container != null && container.DtmId != null && excluded.Contains(container.DtmId));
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
