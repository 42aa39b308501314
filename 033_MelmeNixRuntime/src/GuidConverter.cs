using System;
using System.Globalization;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Converts between DTM ids (system tags as text) and Guids; the text form is the braced upper-case form.
    /// </summary>
    public static class GuidConverter
    {
        public static string GuidToString(this Guid guid)
        {
            return guid.ToString("B", CultureInfo.InvariantCulture).ToUpperInvariant();
        }

        public static Guid StringToGuid(this string guid)
        {
            if (string.IsNullOrEmpty(guid))
            {
                return Guid.Empty;
            }

            return new Guid(guid);
        }

        /// <summary>True when the text is a Guid in any of the usual forms.</summary>
        public static bool CheckGuidFormat(string guid)
        {
            Guid result;
            return !string.IsNullOrEmpty(guid) && Guid.TryParse(guid, out result);
        }
    }
}
