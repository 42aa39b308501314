// Stand-in for the FDT 3 CLR extension API: settings a surrogate is started with.
namespace Fdt.ClrExtension
{
    public class SurrogateConfiguration
    {
        /// <summary>
        /// The frame's manager of the child processes it starts; the real surrogate registers its process with it. The
        /// stand-in's surrogate runs in the frame's process and starts no child process, so it only carries it.
        /// </summary>
        public object ChildProcessManager { get; set; }

        public string InteractionManagerConfiguration { get; set; }

        public bool ForceShutdown { get; set; }
    }
}
