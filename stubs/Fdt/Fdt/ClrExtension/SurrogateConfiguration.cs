// Stand-in for the FDT CLR extension API: settings a surrogate is started with.
namespace Fdt.ClrExtension
{
    public class SurrogateConfiguration
    {
        public IChildProcessManager ChildProcessManager { get; set; }

        public string InteractionManagerConfiguration { get; set; }

        public bool ForceShutdown { get; set; }
    }
}
