using System;

namespace MelmeNix.Runtime.Utilities.Fdt1
{
    /// <summary>
    /// Provides useful static methods for handling the Fdt1.
    /// </summary>
    public static class Fdt1Helper
    {
        /// <summary>
        /// Creates a new, standardized format (uppercase) invoke id. The invoke id is usually a Guid.
        /// </summary>
        /// <returns>The new invoke id.</returns>
        public static string NewInvokeId()
        {
            // The "D" format gives 32 hex digits in 8-4-4-4-12 groups, for example
            // "0f8fad5b-d9cb-469f-a165-70867728950e", which then becomes
            // "0F8FAD5B-D9CB-469F-A165-70867728950E".
            return StandardizeInvokeId(Guid.NewGuid().ToString("D"));
        }

        /// <summary>
        /// Standardizes the given id e.g. convert it into upper case for further processing.
        /// </summary>
        /// <param name="id">The guid to transform as string.</param>
        /// <returns>A transformed guid as string.</returns>
        public static string StandardizeInvokeId(string id)
        {
            // Ids are compared by exact string, so every id must pass through here before it is
            // stored or looked up; the invariant casing keeps the result independent of the
            // current culture. A null id throws NullReferenceException.
            return id.ToUpperInvariant();
        }
    }
}
