// Stand-in for the FDT 2 common components: a DTM writes trace messages to the frame.
using System.Runtime.Serialization;

namespace Fdt.Frame
{
    public interface ITrace
    {
        void TraceEvent(TraceEventType eventType, string classification, string message, params ISerializable[] data);
        void TraceEvent(TraceEventType eventType, string classification, string message);
    }
}
