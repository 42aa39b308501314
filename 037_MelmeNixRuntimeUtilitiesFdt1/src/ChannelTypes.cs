namespace MelmeNix.Runtime.Utilities.Fdt1 {

    /// <summary>
    /// Values are distinct bits, so kinds combine with bitwise OR.
    /// </summary>
    [System.Flags()]
    public enum ChannelTypes {

        Communication = 1,

        ModuleSlot = 2,

        ProcessValue = 4,

        // The kinds of a channel's value as the FDT 1.2 channel XML types it (xsd:nonNegativeInteger, Omitted,
        // xsd:boolean).
        Integer = 8,

        Omitted = 16,

        Boolean = 32,
    }
}
