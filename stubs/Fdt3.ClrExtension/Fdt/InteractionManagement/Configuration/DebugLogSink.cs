// Stand-in for the FDT 3 interaction manager: the log sink that traces the calls to the debugger output.
namespace Fdt.InteractionManagement.Configuration
{
    public class DebugLogSink
    {
        public void Write(string message)
        {
            System.Diagnostics.Debug.WriteLine(message);
        }
    }
}
