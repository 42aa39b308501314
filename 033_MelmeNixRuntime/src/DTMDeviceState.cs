namespace MelmeNix.Runtime
{
    /// <summary>
    /// State of the DTM that contains the device.
    /// </summary>
    public enum DTMDeviceState
    {
        /// <summary>
        /// No state is provided.
        /// A host is only allowed to display the state, but it is not
        /// allowed to do some activities that are based on the state information.
        /// </summary>
        None,

        /// <summary>
        /// The DTM is in device state.
        /// </summary>
        Device,

        /// <summary>
        /// The DTM is in diagnosis state.
        /// </summary>
        Diagnosis,

        /// <summary>
        /// The DTM is in OEM state.
        /// </summary>
        OEM,

        // The same values under the names the runtime's files use.
        Normal = None,
        Online = None,
        Alarm = Diagnosis,
        Warning = OEM,

        // The same values under the names of the FDT 1.2 icon states.
        Available = Device,
        Required = Diagnosis,
        Selected = OEM
    }
}
