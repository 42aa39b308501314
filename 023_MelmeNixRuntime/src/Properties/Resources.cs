namespace MelmeNix.Runtime.Properties
{
    /// <summary>
    /// Texts of the runtime's core; the resources are not part of the sources, each answers with its own name.
    /// </summary>
    internal static class Resources
    {
        public static string RuntimeFrameSettings_XMLCouldNotBeLoaded
        {
            get { return "RuntimeFrameSettings_XMLCouldNotBeLoaded"; }
        }

        public static string AsyncCallback_JobNotRegisteredInDtm
        {
            get { return "AsyncCallback_JobNotRegisteredInDtm"; }
        }

        public static string EventDispatcherName
        {
            get { return "EventDispatcherName"; }
        }

        public static string QueueWorkerThreadNameTemplate
        {
            get { return "QueueWorkerThreadNameTemplate"; }
        }
    }
}
