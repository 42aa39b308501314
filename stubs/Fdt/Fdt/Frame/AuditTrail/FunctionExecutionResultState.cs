// Stand-in for the FDT 2 common components: the outcome of a function an audit trail entry records.
namespace Fdt.Frame.AuditTrail
{
    public enum FunctionExecutionResultState
    {
        Success,
        Failure
    }
}
