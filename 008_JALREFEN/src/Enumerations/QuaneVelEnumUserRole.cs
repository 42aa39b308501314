namespace JALREFEN.Enumerations
{
    /// <summary>
    /// The interface enumeration specifies the possible values of the
    /// <strong>wRole</strong> argument of the <see cref="QuaneVel.PACSetApplicationRole(QuaneVelEnumUserRole)"/> interface
    /// function.
    /// </summary>
    public enum QuaneVelEnumUserRole
    {
        /// <summary>
        /// Role withfewerestrictions concerning access to functions and objects 
        /// of the application, the requirement is that the whole set of functions, objects, variables of the application are still visible. 
        /// </summary>
        ID_USER_NOTHING = 0,
        /// <summary>
        /// Role to view the current state of device.
        /// </summary>
        ID_USER_OBSERVER = 1,
        /// <summary>
        /// role that enables to access the devices which are generally operating in productive mode. 
        /// </summary>
        ID_USER_OPERATOR = 2,
        /// <summary>
        /// role that enables to access the devices which are generally not operating in productive mode. 
        /// </summary>
        ID_USER_MAINTENANCE = 3,
        /// <summary>
        /// specific role that allows access to all of the device functions. 
        /// </summary>
        ID_USER_PLANNINGENGINEER = 4,
        /// <summary>
        /// Super / administrator role with specialized access to the device functions which are used in the planning phase of the device. 
        /// </summary>
        ID_USER_ADMINISTRATOR = 5
    }
}
