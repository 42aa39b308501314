namespace MelmeNix.Runtime.Utilities.Fdt1 {

    /// <summary>
    /// Values are distinct bits, so kinds combine with bitwise OR.
    /// </summary>
    [System.Flags()]
    public enum ChannelTypes {

        Communication = 1,

        ModuleSlot = 2,

        ProcessValue = 4,
    }
}
