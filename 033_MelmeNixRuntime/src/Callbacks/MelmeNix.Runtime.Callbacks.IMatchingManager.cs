using System.Collections.Generic;
using System.Linq;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// This interface has to be implemented by the Frame Application.
    /// The matching manager will be used to determine a list of potential matches based on the current device
    /// identification data and the scanned data. A call will be triggered from
    /// the core to Test if a DTM can become a potential match for one or more devices identified during a
    /// scan during the process.
    /// The Frame has to pass the DI for IMatching and IMatchData to the matching algorithm of the DI for
    /// DeviceInfo.
    /// IMatching and IMatchData contain device identification information which is required by the matching
    /// algorithm and can contain non-FDT-defined information.
    /// </summary>
    public interface IMatchingManager
    {
        /// <summary>
        /// Gets a list of device ids that match to the provided profile scan definitions.
        /// One of the frame functions to request this object.
        /// </summary>
        /// <param name="generalDeviceIdentificationFromScanning">
        /// Instance object of a general device identification requested with DTMScanRequest.
        /// </param>
        /// <param name="deviceIdentificationEntries">
        /// List of device identification entries.
        /// Entries that are included in the communication interface's device identification will have their appropriate
        /// subclass of FDTDeviceIdentificationEntries.
        /// Other unidentified entries have their entry string set with theetry's unique key string only. 
        /// This can be used to include non-FDT-defined device identification attributes in the matching algorithm.
        /// Device identification entries that are part of the 'general' part of the device identification need
        /// not be included.
        /// </param>
        /// <param name="doesSupportSubTopologyInterface">
        /// True, if the IDTM interface of the device DTM supports the ISubTopology interface.
        /// This information can be of special interest when creating a new device DTM instance from a 
        /// product family DTM. In this case, the networking characteristic of the DTM needs to be checked.
        /// </param>
        /// <returns>
        /// A list containing all device ids that match or that are potential matches.
        /// </returns>
        List<MatchingDeviceResult> GetMatches(IGeneralDeviceIdentificationInfo generalDeviceIdentificationFromScanning, System.Collections.Generic.List<IDeviceIdentificationEntry> deviceIdentificationEntries, bool doesSupportSubTopologyInterface);
    }
}
