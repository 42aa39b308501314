namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Log and exception texts of the FDT 1.2 runtime. The texts are not part of the sources: each returns its own name.</summary>
    internal static class Locals
    {
        internal static class LocStringFdt1
        {
            internal static string DtmContainer_Fdt1SaveRequest_Constructor_ForAll => nameof(DtmContainer_Fdt1SaveRequest_Constructor_ForAll);
            internal static string DtmContainer_InternalModuleProxy_IModuleProxy_DTMParameters_Set_Parameter_NullReferenceNotAllowed => nameof(DtmContainer_InternalModuleProxy_IModuleProxy_DTMParameters_Set_Parameter_NullReferenceNotAllowed);
            internal static string DtmRuntime_DtmReferenceRegister_RegisterReference_LogText => nameof(DtmRuntime_DtmReferenceRegister_RegisterReference_LogText);
            internal static string Dtm_DtmReference_Decrement_LogText => nameof(Dtm_DtmReference_Decrement_LogText);
        }
    }
}
