namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// Describes the result of an action that might be skipped. Is not <c>null</c> in all cases!
    /// </summary>
    /// <typeparam name="T">The specific result type</typeparam>
    public class FuncResult<T>
    {
        /// <summary>
        /// Absent result if <see cref="Executed"/> is false
        /// </summary>
        public readonly T Value;
        /// <summary>
        /// Indicates whether the related action was executed or skipped
        /// </summary>
        public readonly bool Executed;

        /// <summary>
        /// Creates new <see cref="FuncResult"/> for a skipped action.
        /// </summary>
        public FuncResult()
        {
            // Value keeps default(T), so callers must check Executed before using it.
            this.Executed = false;
        }

        /// <summary>
        /// Creates new <see cref="FuncResult"/> for an executed action.
        /// </summary>
        /// <param name="value">The result of the action</param>
        public FuncResult(T value)
        {
            // Executed is true even when value is null or default, so a null Value can still be a
            // real result.
            this.Value = value;
            this.Executed = true;
        }
    }
}
