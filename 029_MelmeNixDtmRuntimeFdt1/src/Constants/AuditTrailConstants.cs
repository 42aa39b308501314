namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Attribute names of the FDT 1.3 audit trail document.</summary>
    internal static class AuditTrailConstants
    {
        internal const string DescriptorAttributeAuditTrail = "descriptor";
        internal const string ValueAttributeAuditTrail = "value";
        internal const string ParameterNameAttributeAuditTrail = "name";
    }
}
