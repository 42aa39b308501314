// Stand-in for the FDT 2 common components: called when a communication channel aborts a connection.
namespace Fdt.Communication
{
    public delegate void AbortCallback(AbortMessage abortMessage);
}
