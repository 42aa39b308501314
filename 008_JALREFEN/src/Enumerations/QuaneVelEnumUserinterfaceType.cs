/*
 * Lists the frame types a user interface can be opened as, each with a fixed integer.
 */
namespace JALREFEN.Enumerations
{
    /// <summary>
    /// The interface enumeration specifies the standard frames displays of the application.
    /// </summary>
    public enum QuaneVelEnumUserinterfaceType
    {
        /// <summary>
        /// Numbers are explicit and not contiguous: 10, 18 and 19 have no name, so a cast from one
        /// of them yields an unnamed value and a loop over 0 to 29 meets gaps.
        /// </summary>
        PW_FRM_USERDEFINED = 0,
        PW_FRM_CONFIGURATION = 1,
        PW_FRM_PARAMETER = 2,
        PW_FRM_DIAGNOSIS = 3,
        PW_FRM_SIMULATE = 4,
        PW_FRM_ONLINE = 5,
        PW_FRM_SERVICE = 6,
        PW_FRM_MEASUREMENT = 7,
        PW_FRM_TREND = 8,
        PW_FRM_SETVALUE = 9,

        PW_FRM_ASSET_MANAGEMENT = 11,
        PW_FRM_AUDIT_TRAIL = 12,
        PW_FRM_MANAGEMENT = 13,
        PW_FRM_OFFLINE_COMPARE = 14,
        PW_FRM_ONLINE_COMPARE = 15,

        PW_FRM_PROPERTIES = 16,
        PW_FRM_EDIT = 17,

        PW_FRM_DEVICEDEFINED = 20,

        PW_FRM_ABOUT = 21,
        PW_FRM_OPTIONS = 22,
        PW_FRM_PWPOWINDOW = 23,
        PW_FRM_ADDIN_STANDARD = 24,

        PW_FRM_CALIBRATION = 25,
        PW_FRM_IDENTIFY = 26,
        PW_FRM_MAINOPERATION = 27,
        PW_FRM_NETWORKMANAGEMENT = 28,
        PW_FRM_PRINT = 29,
    }
}
