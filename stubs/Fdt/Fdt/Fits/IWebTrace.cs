// Stand-in for the FDT 3 common components: tracing of a web user interface.
namespace Fdt.Fits
{
    public interface IWebTrace
    {
        void Trace(WebTraceLevel traceLevel, string messageId, string message, string asyncId);

        bool IsTraceLevelEnabled(WebTraceLevel level);
    }
}
