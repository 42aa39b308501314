namespace MelmeNix.Runtime
{
    /// <summary>
    /// Provides the event logging aspect.
    /// </summary>
    public interface ILoggingAspectProvider
    {
        /// <summary>
        /// The frame side of the event log, as described on IEventLoggingAspect.
        /// </summary>
        IEventLoggingAspect EventLoggingAspect { get; }
    }
}
