namespace MelmeNix.Runtime.ComponentImplementation.Utilities
{
    /// <summary>
    /// A class that is able to make the standard StackTrace more readable by converting it to fileline format.
    /// </summary>
    internal class StackTraceFormatter
    {
        /// <summary>
        /// The static function to trigger the "makeover" of the standard StackTrace string.
        /// </summary>
        /// <returns>The formatted stack trace.</returns>
        public static string FormatStackTrace()
        {
            // Frame 0 would be FormatStackTrace itself, so it is skipped; true asks for file and
            // line data, which is empty or zero without debug symbols.
            var st = new System.Diagnostics.StackTrace(1, true);  //skip 1st frame as that is this class

            var stringBuilder = new System.Text.StringBuilder();
            var frames = st.GetFrames();  // get method calls (frames)

            // write method name and line of each frame in the stack
            foreach (var fr in frames)
            {
                // Each frame gives one line with method, declaring type, line number and file
                // name.
                stringBuilder.AppendLine("  -- " + fr.GetMethod().Name + " in " + fr.GetMethod().DeclaringType.FullName + ", Line " + fr.GetFileLineNumber() + " in " + fr.GetFileName());
            }
            return stringBuilder.ToString();
        }
    }
}
