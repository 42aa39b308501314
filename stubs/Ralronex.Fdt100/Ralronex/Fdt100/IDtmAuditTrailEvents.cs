// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmAuditTrailEvents.
namespace Ralronex.Fdt100
{
    public interface IDtmAuditTrailEvents
    {
        bool OnEndTransaction(string deviceId);
        bool OnStartTransaction(string deviceId);
        void OnAuditTrailEvent(string deviceId, string auditTrailData);
    }
}
