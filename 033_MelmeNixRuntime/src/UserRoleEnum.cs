namespace MelmeNix.Runtime
{
    /// <summary>
    /// Role of a user.
    /// </summary>
    public enum UserRoleEnum
    {
        /// <summary>
        /// none is 0, and the roles follow the order of the members.
        /// </summary>
        none = 0,
        administrator = 1,
        planningEngineer = 2,
        maintenanceEngineer = 3,
        systemOperator = 4,
        systemObserver = 5,

        // The same values under the names the FDT 3 runtime uses.
        Administrator = administrator,
        SupervisorDev = planningEngineer,
        Maintenance = maintenanceEngineer,
        Operator = systemOperator,
        Observer = systemObserver,

        // The same values under the names the FDT 1.2 utilities (037) and the FDT 2 runtime (030) use; which of
        // this enum's roles each name stands for is not in the sources: the pairing here is a guess.
        None = none,
        Technician = planningEngineer,
        Instructor = administrator,
        Stakeholder = systemObserver,
        FieldEngineer = planningEngineer,
        FieldProcessEngineer = administrator,
        ProcessSpecialist = none,
        Simulation = systemOperator,
        Service = maintenanceEngineer
    }
}
