/*
 * Each getter returns its member name through nameof, so a caller that shows or formats
 * DTMContainer023 gets the text "DTMContainer023". The numbered names match no other code here.
 */
namespace MelmeNix.DtmRuntime.Fdt2.Resources {
    /// <summary>
    ///   The strings of the FDT 2 DTM container. Their texts are not in this repository: each resource returns its own
    ///   name.
    /// </summary>
    internal class DtmContainerResources {

        /// <summary>
        /// BlankString yields the text "BlankString", not an empty text, so a caller that tests it
        /// for emptiness sees it as filled.
        /// </summary>
        internal static string BlankString => nameof(BlankString);
        internal static string DTMContainer023 => nameof(DTMContainer023);
        internal static string DTMContainer024 => nameof(DTMContainer024);
        internal static string DTMContainer059 => nameof(DTMContainer059);
        internal static string DTMContainer060 => nameof(DTMContainer060);
        internal static string DTMContainer061 => nameof(DTMContainer061);
        internal static string DTMContainer062 => nameof(DTMContainer062);
        internal static string DTMContainer064 => nameof(DTMContainer064);
        internal static string DTMContainer066 => nameof(DTMContainer066);
        internal static string DTMContainer067 => nameof(DTMContainer067);
        internal static string DTMContainerBase055 => nameof(DTMContainerBase055);
        internal static string DTMFunctions058 => nameof(DTMFunctions058);
        internal static string DTMFunctions059 => nameof(DTMFunctions059);
        internal static string DTMPersistence034 => nameof(DTMPersistence034);
        internal static string DTMStateMachine071 => nameof(DTMStateMachine071);
    }
}
