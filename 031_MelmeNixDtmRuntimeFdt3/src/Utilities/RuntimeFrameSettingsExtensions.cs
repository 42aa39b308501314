/*
 * Gives the FDT 3 runtime one generic setting look-up: string, bool and int go straight to the
 * frame settings' own overloads, and any other type is read as text and converted, with the
 * default returned when the text is null, empty or does not convert.
 */
using System;
using System.Globalization;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// The typed setting look-up the FDT 3 runtime calls (<c>Settings.GetSetting&lt;T&gt;(xPath, default)</c>), made from
    /// the core's string/bool/int look-ups.
    /// </summary>
    internal static class RuntimeFrameSettingsExtensions
    {
        public static T GetSetting<T>(this IRuntimeFrameSettings settings, string xPath, T defaultValue)
        {
            if (settings == null)
            {
                throw new ArgumentNullException("settings");
            }

            object result;
            if (typeof(T) == typeof(string))
            {
                result = settings.GetSetting(xPath, (string)(object)defaultValue);
            }
            else if (typeof(T) == typeof(bool))
            {
                result = settings.GetSetting(xPath, (bool)(object)defaultValue);
            }
            else if (typeof(T) == typeof(int))
            {
                result = settings.GetSetting(xPath, (int)(object)defaultValue);
            }
            else
            {
                string text = settings.GetSetting(xPath, (string)null);
                // Null or empty text returns the default without trying any conversion.
                if (string.IsNullOrEmpty(text))
                {
                    return defaultValue;
                }

                try
                {
                    // Enums parse by member name without case, so "verbose" matches Verbose; a
                    // nullable type such as int? converts to its underlying int, so "5" becomes 5.
                    result = typeof(T).IsEnum
                        ? Enum.Parse(typeof(T), text, true)
                        : Convert.ChangeType(text, Nullable.GetUnderlyingType(typeof(T)) ?? typeof(T), CultureInfo.InvariantCulture);
                }
                catch (Exception ex) when (ex is FormatException || ex is ArgumentException || ex is InvalidCastException || ex is OverflowException)
                {
                    // Text that does not convert, such as "abc" for a double, yields the default
                    // instead of an exception.
                    return defaultValue;
                }
            }

            return (T)result;
        }
    }
}
